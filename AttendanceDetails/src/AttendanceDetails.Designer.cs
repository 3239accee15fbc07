#pragma warning disable 1591

    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class AttendanceDetails : global::System.Data.DataSet {
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class EmployeeAttendanceRow : global::System.Data.DataRow {

			[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
			public bool Is_7d3Null() {
				return this.IsNull(this.tableEmployeeAttendance._7d3Column);
			}

			[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
			public void Set_7d3Null() {
				this[this.tableEmployeeAttendance._7d3Column] = global::System.Convert.DBNull;
			}
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_6d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._6d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_6d3Null() {
                this[this.tableEmployeeAttendance._6d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_5d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._5d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_5d3Null() {
                this[this.tableEmployeeAttendance._5d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_4d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._4d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_4d3Null() {
                this[this.tableEmployeeAttendance._4d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_3d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._3d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_3d3Null() {
                this[this.tableEmployeeAttendance._3d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_2d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._2d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_2d3Null() {
                this[this.tableEmployeeAttendance._2d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_1d3Null() {
                return this.IsNull(this.tableEmployeeAttendance._1d3Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_1d3Null() {
                this[this.tableEmployeeAttendance._1d3Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_28d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._28d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_28d4Null() {
                this[this.tableEmployeeAttendance._28d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_31d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._31d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_31d4Null() {
                this[this.tableEmployeeAttendance._31d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_30d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._30d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_30d4Null() {
                this[this.tableEmployeeAttendance._30d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_29d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._29d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_29d4Null() {
                this[this.tableEmployeeAttendance._29d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_27d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._27d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_27d4Null() {
                this[this.tableEmployeeAttendance._27d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_26d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._26d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_26d4Null() {
                this[this.tableEmployeeAttendance._26d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_25d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._25d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_25d4Null() {
                this[this.tableEmployeeAttendance._25d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_24d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._24d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_24d4Null() {
                this[this.tableEmployeeAttendance._24d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_23d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._23d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_23d4Null() {
                this[this.tableEmployeeAttendance._23d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_22d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._22d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_22d4Null() {
                this[this.tableEmployeeAttendance._22d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_21d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._21d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_21d4Null() {
                this[this.tableEmployeeAttendance._21d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_20d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._20d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_20d4Null() {
                this[this.tableEmployeeAttendance._20d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_19d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._19d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_19d4Null() {
                this[this.tableEmployeeAttendance._19d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_18d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._18d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_18d4Null() {
                this[this.tableEmployeeAttendance._18d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_17d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._17d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_17d4Null() {
                this[this.tableEmployeeAttendance._17d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_16d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._16d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_16d4Null() {
                this[this.tableEmployeeAttendance._16d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_15d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._15d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_15d4Null() {
                this[this.tableEmployeeAttendance._15d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_14d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._14d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_14d4Null() {
                this[this.tableEmployeeAttendance._14d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_13d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._13d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_13d4Null() {
                this[this.tableEmployeeAttendance._13d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_12d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._12d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_12d4Null() {
                this[this.tableEmployeeAttendance._12d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_11d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._11d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_11d4Null() {
                this[this.tableEmployeeAttendance._11d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_10d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._10d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_10d4Null() {
                this[this.tableEmployeeAttendance._10d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_9d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._9d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_9d4Null() {
                this[this.tableEmployeeAttendance._9d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_8d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._8d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_8d4Null() {
                this[this.tableEmployeeAttendance._8d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_7d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._7d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_7d4Null() {
                this[this.tableEmployeeAttendance._7d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_6d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._6d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_6d4Null() {
                this[this.tableEmployeeAttendance._6d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_5d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._5d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_5d4Null() {
                this[this.tableEmployeeAttendance._5d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_4d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._4d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_4d4Null() {
                this[this.tableEmployeeAttendance._4d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_3d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._3d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_3d4Null() {
                this[this.tableEmployeeAttendance._3d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_2d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._2d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_2d4Null() {
                this[this.tableEmployeeAttendance._2d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_1d4Null() {
                return this.IsNull(this.tableEmployeeAttendance._1d4Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_1d4Null() {
                this[this.tableEmployeeAttendance._1d4Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_31d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._31d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_31d2Null() {
                this[this.tableEmployeeAttendance._31d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_30d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._30d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_30d2Null() {
                this[this.tableEmployeeAttendance._30d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_29d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._29d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_29d2Null() {
                this[this.tableEmployeeAttendance._29d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_28d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._28d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_28d2Null() {
                this[this.tableEmployeeAttendance._28d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_27d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._27d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_27d2Null() {
                this[this.tableEmployeeAttendance._27d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_26d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._26d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_26d2Null() {
                this[this.tableEmployeeAttendance._26d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_25d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._25d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_25d2Null() {
                this[this.tableEmployeeAttendance._25d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_24d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._24d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_24d2Null() {
                this[this.tableEmployeeAttendance._24d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_23d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._23d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_23d2Null() {
                this[this.tableEmployeeAttendance._23d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_22d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._22d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_22d2Null() {
                this[this.tableEmployeeAttendance._22d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_21d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._21d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_21d2Null() {
                this[this.tableEmployeeAttendance._21d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_20d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._20d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_20d2Null() {
                this[this.tableEmployeeAttendance._20d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_19d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._19d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_19d2Null() {
                this[this.tableEmployeeAttendance._19d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_18d2Null() {
                return this.IsNull(this.tableEmployeeAttendance._18d2Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_18d2Null() {
                this[this.tableEmployeeAttendance._18d2Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_1d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._1d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_1d7Null() {
                this[this.tableEmployeeAttendance._1d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_2d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._2d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_2d7Null() {
                this[this.tableEmployeeAttendance._2d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_3d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._3d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_3d7Null() {
                this[this.tableEmployeeAttendance._3d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_4d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._4d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_4d7Null() {
                this[this.tableEmployeeAttendance._4d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_5d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._5d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_5d7Null() {
                this[this.tableEmployeeAttendance._5d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_6d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._6d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_6d7Null() {
                this[this.tableEmployeeAttendance._6d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_7d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._7d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_7d7Null() {
                this[this.tableEmployeeAttendance._7d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_8d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._8d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_8d7Null() {
                this[this.tableEmployeeAttendance._8d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_9d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._9d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_9d7Null() {
                this[this.tableEmployeeAttendance._9d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_10d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._10d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_10d7Null() {
                this[this.tableEmployeeAttendance._10d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_11d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._11d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_11d7Null() {
                this[this.tableEmployeeAttendance._11d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_12d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._12d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_12d7Null() {
                this[this.tableEmployeeAttendance._12d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_13d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._13d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_13d7Null() {
                this[this.tableEmployeeAttendance._13d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_14d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._14d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_14d7Null() {
                this[this.tableEmployeeAttendance._14d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_15d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._15d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_15d7Null() {
                this[this.tableEmployeeAttendance._15d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_16d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._16d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_16d7Null() {
                this[this.tableEmployeeAttendance._16d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_17d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._17d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_17d7Null() {
                this[this.tableEmployeeAttendance._17d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_18d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._18d7Column);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public void Set_18d7Null() {
                this[this.tableEmployeeAttendance._18d7Column] = global::System.Convert.DBNull;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            public bool Is_19d7Null() {
                return this.IsNull(this.tableEmployeeAttendance._19d7Column);
            }
        }
    }

#pragma warning restore 1591
