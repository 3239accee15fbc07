public partial class AttendanceDetails : global::System.Data.DataSet {
    public partial class EmployeeAttendanceRow : global::System.Data.DataRow {

        /// <summary>
        /// The debugger attribute marks the method as non-user code, so with Just My Code turned on
        /// a debugger steps over it and does not stop at breakpoints inside; every method in this
        /// class carries the same mark, so stepping into any of them returns straight to the
        /// caller.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_23Null() {
            // Convert.DBNull is the same singleton as DBNull.Value, and writing it through the
            // DataRow indexer stores a database null, not a C# null. The write runs the column's
            // checks: NoNullAllowedException when the column's AllowDBNull is false,
            // ReadOnlyException when the column is read-only.
            this[this.tableEmployeeAttendance._23Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// Each IsNull method pairs with the Set method after it, and both must name the same
        /// column field of tableEmployeeAttendance; pointing the two at different columns would let
        /// a caller clear one column and then test another.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_24Null() {
            // IsNull reads the row's default version: the proposed value while an edit opened with
            // BeginEdit is pending, otherwise the current value. It returns true only for DBNull,
            // so an empty string or a zero held in _24Column gives false.
            return this.IsNull(this.tableEmployeeAttendance._24Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_24Null() {
            // Outside an explicit edit the assignment acts as a one-step edit: ColumnChanging and
            // ColumnChanged are raised for _24Column, then RowChanging and RowChanged with the
            // Change action. If a ColumnChanging handler throws, the old value stays and the
            // exception reaches whoever called Set_24Null.
            this[this.tableEmployeeAttendance._24Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// Tracing one column: an Unchanged row holding 8 in _25Column gives false from Is_25Null;
        /// after Set_25Null it gives true and RowState becomes Modified. RejectChanges then
        /// restores 8 and false, whereas AcceptChanges makes the null the new original value.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_25Null() {
            return this.IsNull(this.tableEmployeeAttendance._25Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_25Null() {
            // Only an Unchanged row moves to Modified here; an Added row stays Added, and a
            // Detached row, made by NewRow but not yet added to its table, stays Detached and
            // simply holds the null with no original version kept.
            this[this.tableEmployeeAttendance._25Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_26Null() {
            // IsNull throws ArgumentNullException when the column reference passed to it is null
            // and ArgumentException when that column belongs to another table, so _26Column has to
            // come from the same table instance this row lives in.
            return this.IsNull(this.tableEmployeeAttendance._26Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_26Null() {
            // A row that was deleted and not yet accepted has no current values, so this write
            // throws DeletedRowInaccessibleException, and Is_26Null on that same row throws it
            // too.
            this[this.tableEmployeeAttendance._26Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_27Null() {
            // A DataColumn's DefaultValue is DBNull unless it was set otherwise, so for a row
            // fresh from NewRow this check returns true until something is assigned to _27Column,
            // provided that column's default was left unchanged.
            return this.IsNull(this.tableEmployeeAttendance._27Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_27Null() {
            this[this.tableEmployeeAttendance._27Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_28Null() {
            // Is_28Null only reads: it opens no edit, raises no events and leaves RowState and
            // every row version as they were, so it can be called any number of times before the
            // column value is read.
            return this.IsNull(this.tableEmployeeAttendance._28Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_28Null() {
            // Inside an explicit BeginEdit the null lands in the proposed version only: Is_28Null
            // already sees it, EndEdit commits it, and CancelEdit discards it and brings back
            // whatever _28Column held before the edit.
            this[this.tableEmployeeAttendance._28Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_29Null() {
            // A column that has an Expression is read-only, so clearing it this way throws
            // ReadOnlyException; the IsNull check on such a column reports whether its computed
            // result is DBNull.
            return this.IsNull(this.tableEmployeeAttendance._29Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_29Null() {
            // Columns that make up the table's PrimaryKey have AllowDBNull set to false, so
            // calling Set_29Null on a key column throws NoNullAllowedException rather than leaving
            // the key null.
            this[this.tableEmployeeAttendance._29Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_30Null() {
            // After Set_30Null on an Unchanged row, the earlier value stays readable as
            // row[column, DataRowVersion.Original] until AcceptChanges runs, while the Current
            // version and Is_30Null report the null.
            return this.IsNull(this.tableEmployeeAttendance._30Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_30Null() {
            // A DataView RowFilter that tests this column with IS NULL matches the row once
            // Set_30Null has run, which is the same test Is_30Null makes for a single row.
            this[this.tableEmployeeAttendance._30Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_31Null() {
            // DataRow writes are not synchronized, so if another thread can reach this row, calls
            // to Set_31Null and the other setters need locking by the caller; reads alone on all
            // threads need none.
            return this.IsNull(this.tableEmployeeAttendance._31Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_31Null() {
            this[this.tableEmployeeAttendance._31Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// The d1 group repeats the same two-method shape for its own columns. Clearing one column
        /// never touches another: Set_1d1Null leaves _1d2Column exactly as it was.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_1d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._1d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_1d1Null() {
            // Once an Unchanged row turns Modified through Set_1d1Null, DataTable.GetChanges,
            // including GetChanges(DataRowState.Modified), returns it until AcceptChanges or
            // RejectChanges resets its state.
            this[this.tableEmployeeAttendance._1d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_2d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._2d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_2d1Null() {
            this[this.tableEmployeeAttendance._2d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_3d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._3d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_3d1Null() {
            // Any expression column whose Expression refers to _3d1Column is recomputed after this
            // write, so clearing this column can change a computed value elsewhere in the table as
            // a side effect.
            this[this.tableEmployeeAttendance._3d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_4d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._4d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_4d1Null() {
            this[this.tableEmployeeAttendance._4d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_5d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._5d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_5d1Null() {
            // If _5d1Column is on the child side of a ForeignKeyConstraint, a null passes that
            // constraint, because a null child value needs no matching parent row.
            this[this.tableEmployeeAttendance._5d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_6d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._6d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_6d1Null() {
            this[this.tableEmployeeAttendance._6d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_7d1Null() {
            // There is no required call order among these methods: any check can run before or
            // after any clear, and each pair works on its own, so several columns can be cleared
            // in whatever order suits the caller.
            return this.IsNull(this.tableEmployeeAttendance._7d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_7d1Null() {
            this[this.tableEmployeeAttendance._7d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_8d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._8d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_8d1Null() {
            this[this.tableEmployeeAttendance._8d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_9d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._9d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_9d1Null() {
            // What gets stored is a DBNull object, not a null reference; code that later reads
            // _9d1Column through the indexer and casts it to a value type such as int gets
            // InvalidCastException, which is what the matching IsNull check lets a caller avoid.
            this[this.tableEmployeeAttendance._9d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_10d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._10d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_10d1Null() {
            this[this.tableEmployeeAttendance._10d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_11d1Null() {
            // Calling Set_11d1Null on a column that already holds DBNull writes DBNull again, so
            // the stored value and the result of Is_11d1Null stay the same.
            return this.IsNull(this.tableEmployeeAttendance._11d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_11d1Null() {
            this[this.tableEmployeeAttendance._11d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_12d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._12d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_12d1Null() {
            this[this.tableEmployeeAttendance._12d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_13d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._13d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_13d1Null() {
            this[this.tableEmployeeAttendance._13d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_14d1Null() {
            // The result of Is_14d1Null describes the moment of the call; if a handler or another
            // piece of code writes _14d1Column between the check and a later read, that read can
            // see a different value.
            return this.IsNull(this.tableEmployeeAttendance._14d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_14d1Null() {
            this[this.tableEmployeeAttendance._14d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_15d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._15d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_15d1Null() {
            this[this.tableEmployeeAttendance._15d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_16d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._16d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_16d1Null() {
            this[this.tableEmployeeAttendance._16d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_17d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._17d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_17d1Null() {
            this[this.tableEmployeeAttendance._17d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_18d1Null() {
            // A ColumnChanging handler receives DBNull as the proposed value for _18d1Column and
            // may replace it before it is stored, so after Set_18d1Null returns, Is_18d1Null can
            // still be false.
            return this.IsNull(this.tableEmployeeAttendance._18d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_18d1Null() {
            this[this.tableEmployeeAttendance._18d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_19d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._19d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_19d1Null() {
            this[this.tableEmployeeAttendance._19d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_20d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._20d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_20d1Null() {
            this[this.tableEmployeeAttendance._20d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_21d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._21d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_21d1Null() {
            this[this.tableEmployeeAttendance._21d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_22d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._22d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_22d1Null() {
            this[this.tableEmployeeAttendance._22d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_23d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._23d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_23d1Null() {
            this[this.tableEmployeeAttendance._23d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_24d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._24d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_24d1Null() {
            this[this.tableEmployeeAttendance._24d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_25d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._25d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_25d1Null() {
            this[this.tableEmployeeAttendance._25d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_26d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._26d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_26d1Null() {
            this[this.tableEmployeeAttendance._26d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_27d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._27d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_27d1Null() {
            this[this.tableEmployeeAttendance._27d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_28d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._28d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_28d1Null() {
            this[this.tableEmployeeAttendance._28d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_29d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._29d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_29d1Null() {
            this[this.tableEmployeeAttendance._29d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_30d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._30d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_30d1Null() {
            this[this.tableEmployeeAttendance._30d1Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_31d1Null() {
            return this.IsNull(this.tableEmployeeAttendance._31d1Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_31d1Null() {
            this[this.tableEmployeeAttendance._31d1Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// The d2 group follows the same pattern; the test and the clear in each pair share one
        /// column field, so renaming a column field means changing both bodies together.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_1d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._1d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_1d2Null() {
            this[this.tableEmployeeAttendance._1d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_2d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._2d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_2d2Null() {
            // Because the write goes through the indexer keyed by a DataColumn object rather than
            // by name, renaming the column's ColumnName does not affect Set_3d2Null as long as the
            // column field still points at the same column.
            this[this.tableEmployeeAttendance._2d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_3d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._3d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_3d2Null() {
            this[this.tableEmployeeAttendance._3d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_4d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._4d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_4d2Null() {
            this[this.tableEmployeeAttendance._4d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_5d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._5d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_5d2Null() {
            this[this.tableEmployeeAttendance._5d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_6d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._6d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_6d2Null() {
            this[this.tableEmployeeAttendance._6d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_7d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._7d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_7d2Null() {
            // Like every setter here, Set_7d2Null takes no value and has no way to store anything
            // but DBNull; putting a real value back needs a separate write to _7d2Column.
            this[this.tableEmployeeAttendance._7d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_8d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._8d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_8d2Null() {
            this[this.tableEmployeeAttendance._8d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_9d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._9d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_9d2Null() {
            this[this.tableEmployeeAttendance._9d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_10d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._10d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_10d2Null() {
            this[this.tableEmployeeAttendance._10d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_11d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._11d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_11d2Null() {
            this[this.tableEmployeeAttendance._11d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_12d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._12d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_12d2Null() {
            // If the row sits in a DataTable whose DataSet is in the middle of a load with
            // BeginLoadData, notifications and constraint checks are suspended, so a null written
            // here is only checked when EndLoadData runs.
            this[this.tableEmployeeAttendance._12d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_13d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._13d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_13d2Null() {
            this[this.tableEmployeeAttendance._13d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_14d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._14d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_14d2Null() {
            this[this.tableEmployeeAttendance._14d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_15d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._15d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_15d2Null() {
            this[this.tableEmployeeAttendance._15d2Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_16d2Null() {
            return this.IsNull(this.tableEmployeeAttendance._16d2Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_16d2Null() {
            this[this.tableEmployeeAttendance._16d2Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// The d6 group lists its pairs from 31 downward, with 23 placed ahead of 24; since these
        /// methods share nothing but the row, their listing order has no effect on what any of them
        /// returns or stores.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_31d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._31d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_31d6Null() {
            // A RowChanged handler attached to the table sees this row with RowState already
            // updated when Set_31d6Null finishes its implicit edit, so handlers that count changes
            // observe each clear as one Change action.
            this[this.tableEmployeeAttendance._31d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_30d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._30d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_30d6Null() {
            this[this.tableEmployeeAttendance._30d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_29d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._29d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_29d6Null() {
            this[this.tableEmployeeAttendance._29d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_28d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._28d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_28d6Null() {
            this[this.tableEmployeeAttendance._28d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_27d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._27d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_27d6Null() {
            this[this.tableEmployeeAttendance._27d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_26d6Null() {
            // Is_26d6Null throws the same ArgumentException as the other checks if the row was
            // moved to or built for a different table than the one owning _26d6Column.
            return this.IsNull(this.tableEmployeeAttendance._26d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_26d6Null() {
            this[this.tableEmployeeAttendance._26d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_25d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._25d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_25d6Null() {
            this[this.tableEmployeeAttendance._25d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_23d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._23d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_23d6Null() {
            this[this.tableEmployeeAttendance._23d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_24d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._24d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_24d6Null() {
            this[this.tableEmployeeAttendance._24d6Column] = global::System.Convert.DBNull;
        }
        
        /// <summary>
        /// Clearing _22d6Column on a row that is part of a DataRelation as parent does not remove
        /// the relation; child rows found through GetChildRows by that column simply stop matching
        /// a null key.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_22d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._22d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_22d6Null() {
            this[this.tableEmployeeAttendance._22d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_21d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._21d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_21d6Null() {
            this[this.tableEmployeeAttendance._21d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_20d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._20d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_20d6Null() {
            this[this.tableEmployeeAttendance._20d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_19d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._19d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_19d6Null() {
            this[this.tableEmployeeAttendance._19d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_18d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._18d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_18d6Null() {
            // Set_18d6Null, like the other setters, changes only the in-memory row; nothing in the
            // method sends the null anywhere beyond this DataSet.
            this[this.tableEmployeeAttendance._18d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_17d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._17d6Column);
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_17d6Null() {
            this[this.tableEmployeeAttendance._17d6Column] = global::System.Convert.DBNull;
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_16d6Null() {
            // This last check reads _16d6Column through the same IsNull call as all the others, so
            // it follows the same default-version rule and throws on a deleted row just as they
            // do.
            return this.IsNull(this.tableEmployeeAttendance._16d6Column);
        }
    }
}
