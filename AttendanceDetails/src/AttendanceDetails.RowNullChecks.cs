/*
 * Adds database-null helpers to the typed attendance row: each Is…Null method reports whether one
 * column of the row holds DBNull, and each Set…Null method stores DBNull in one column. Both kinds
 * look up their column through the tableEmployeeAttendance reference the row keeps to its owning
 * typed table, then use the standard DataRow members: IsNull to read and the indexer to write. The
 * only shared state is the row's own stored values and row state, which the setters change and the
 * tests read back. The calls have no required order, but none of them can be used on a deleted
 * row.
 */
using System;
using System.Data;


public partial class AttendanceDetails : DataSet {
    
    public partial class EmployeeAttendanceRow : System.Data.DataRow {
        
        /// <summary>
        /// Writes DBNull through the row indexer, so it takes the same path as any other
        /// assignment: the table raises its column-changing and column-changed events, and an
        /// Unchanged row becomes Modified while its Original version keeps the old value.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_16d6Null() {
            // If the column has AllowDBNull set to false, this assignment throws instead of
            // storing the null. When the row is inside an explicit BeginEdit, the EndEdit that
            // commits the change throws instead.
            this[this.tableEmployeeAttendance._16d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Reads the row's default version. During an explicit BeginEdit that version is the
        /// Proposed one, so a Set call followed by this test already reports true before EndEdit.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_15d6Null() {
            // The column is passed as an object taken from the owning table rather than by name.
            // The lookup therefore keeps working if the column's ColumnName is changed, and no
            // string search runs on each call.
            return this.IsNull(this.tableEmployeeAttendance._15d6Column);
        }
        
        /// <summary>
        /// Worked trace: take an Unchanged row whose _15d6 holds a value. After this call,
        /// Is_15d6Null returns true and RowState is Modified. RejectChanges then restores the old
        /// value, and the test returns false again. AcceptChanges instead makes DBNull the new
        /// Original value.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_15d6Null() {
            this[this.tableEmployeeAttendance._15d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// DebuggerNonUserCode lets a debugger running with Just My Code step over this helper
        /// instead of into it. It has no effect on how the method behaves at run time.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_14d6Null() {
            // Only DBNull counts as null here. A column holding zero, false or any other stored
            // value reports false.
            return this.IsNull(this.tableEmployeeAttendance._14d6Column);
        }
        
        /// <summary>
        /// On a detached row (created with NewRow but not yet added), the assignment changes only
        /// the row's own values. RowState stays Detached, and there is no Original version to roll
        /// back to.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_14d6Null() {
            this[this.tableEmployeeAttendance._14d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// On a deleted row this test throws DeletedRowInaccessibleException, because a deleted row
        /// has no current version to read. Check RowState first when looping over rows that may
        /// include deletions.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_13d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._13d6Column);
        }
        
        /// <summary>
        /// After this call an Unchanged row counts as changed. It therefore appears in GetChanges
        /// on the owning data set and in the table's GetChanges.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_13d6Null() {
            this[this.tableEmployeeAttendance._13d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The test has no side effects: it raises no events and leaves RowState untouched. Calling
        /// it repeatedly, or before every read of the column, costs only a lookup.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_12d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._12d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_12d6Null() {
            // Calling the setter again stores DBNull again. The change events fire again and the
            // state stays Modified, while a row that is still Added stays Added.
            this[this.tableEmployeeAttendance._12d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Callers test here before converting the raw value, because casting DBNull.Value to a
        /// value type such as int throws InvalidCastException.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_11d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._11d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_11d6Null() {
            this[this.tableEmployeeAttendance._11d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The test reads only the default version. Example: an Unchanged row holds 3 here, then
        /// Set_10d6Null runs. This returns true, while the Original version of the column still
        /// holds 3 until AcceptChanges.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_10d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._10d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_10d6Null() {
            // If the column belongs to the table's primary key, AllowDBNull is false, so this
            // setter throws instead of clearing the key.
            this[this.tableEmployeeAttendance._10d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Convert.DBNull is the same object as DBNull.Value. Code elsewhere that compares the raw
        /// column value with DBNull.Value agrees with this test.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_9d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._9d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_9d6Null() {
            this[this.tableEmployeeAttendance._9d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Data sets allow concurrent reads but not unsynchronized writes. Callers that use these
        /// setters from more than one thread need their own locking around the row.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_8d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._8d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_8d6Null() {
            // Any expression column whose expression refers to this column is recomputed after the
            // assignment. Its value can change as a result of storing DBNull.
            this[this.tableEmployeeAttendance._8d6Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_7d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._7d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_7d6Null() {
            // If this column is a child key in a data relation, DBNull no longer matches any
            // parent key, so GetParentRow through that relation returns null afterwards.
            this[this.tableEmployeeAttendance._7d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Rows for which this test returns true also match a table Select or DataView RowFilter
        /// that uses the expression syntax "IS NULL" on the same column.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_6d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._6d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_6d6Null() {
            // Inside an explicit BeginEdit, CancelEdit discards this DBNull, and the column goes
            // back to the value it had before the edit started.
            this[this.tableEmployeeAttendance._6d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// On an Added row, the column stays null after the setter and the state stays Added.
        /// RejectChanges on such a row removes the whole row from the table rather than restoring a
        /// value.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_5d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._5d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_5d6Null() {
            // Outside an explicit edit, each setter call is its own implicit edit and raises its
            // own row-changed event. To clear many columns as one change with a single event, wrap
            // the calls in BeginEdit and EndEdit.
            this[this.tableEmployeeAttendance._5d6Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_4d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._4d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_4d6Null() {
            this[this.tableEmployeeAttendance._4d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// A row that was Unchanged before this call gets both an Original and a Current version.
        /// HasVersion(DataRowVersion.Original) then stays true until AcceptChanges runs.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_3d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._3d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_3d6Null() {
            this[this.tableEmployeeAttendance._3d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Worked trace: a new row receives the column's DefaultValue from NewRow. Calling
        /// Set_2d6Null then replaces that default with DBNull, and Is_2d6Null returns true once the
        /// row is added.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_2d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._2d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_2d6Null() {
            this[this.tableEmployeeAttendance._2d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The test also works on a detached row, which has a current version to read even though
        /// it is not yet in the table's Rows collection.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_1d6Null() {
            return this.IsNull(this.tableEmployeeAttendance._1d6Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_1d6Null() {
            // ItemArray on the row shows DBNull.Value at this column's position after the call, so
            // code that copies whole rows through ItemArray carries the null along.
            this[this.tableEmployeeAttendance._1d6Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// From here the names carry the d5 suffix, running from _31d5 downward. Each pair still
        /// binds to its own column field, so when editing a pair, keep the test and the setter
        /// pointing at the same field.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_31d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._31d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_31d5Null() {
            // AcceptChanges after this call leaves the row Unchanged with DBNull as both its
            // Original and Current value, and the test keeps returning true.
            this[this.tableEmployeeAttendance._31d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_30d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._30d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_30d5Null() {
            this[this.tableEmployeeAttendance._30d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Like every test here, this one goes through DataRow.IsNull with a column object. That
        /// overload also checks that the column belongs to this row's table.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_29d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._29d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_29d5Null() {
            this[this.tableEmployeeAttendance._29d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_28d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._28d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_28d5Null() {
            // Writing the data set with WriteXml leaves out the element for a column holding
            // DBNull. When that XML is read back, the column is null again rather than empty.
            this[this.tableEmployeeAttendance._28d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_27d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._27d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_27d5Null() {
            this[this.tableEmployeeAttendance._27d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_26d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._26d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_26d5Null() {
            this[this.tableEmployeeAttendance._26d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Worked trace: the row is Modified with a value here. Set_25d5Null keeps the state
        /// Modified and overwrites only the Current value, so RejectChanges brings back the value
        /// from the last AcceptChanges, not the value before this call.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_25d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._25d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_25d5Null() {
            this[this.tableEmployeeAttendance._25d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_24d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._24d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_24d5Null() {
            // ImportRow on another table with the same schema copies this DBNull and the row's
            // state, so the null is still there in the copy.
            this[this.tableEmployeeAttendance._24d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_23d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._23d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_23d5Null() {
            this[this.tableEmployeeAttendance._23d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_22d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._22d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_22d5Null() {
            this[this.tableEmployeeAttendance._22d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Sorting a DataView on this column places rows that test true ahead of rows with values
        /// in ascending order, because DBNull compares lower than any stored value.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_21d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._21d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_21d5Null() {
            this[this.tableEmployeeAttendance._21d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_20d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._20d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_20d5Null() {
            // Row-changing handlers on the table see the change before it is stored. An exception
            // thrown there stops the assignment, and the old value stays in place.
            this[this.tableEmployeeAttendance._20d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_19d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._19d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_19d5Null() {
            this[this.tableEmployeeAttendance._19d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_18d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._18d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_18d5Null() {
            this[this.tableEmployeeAttendance._18d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The test reads only the value stored in the row and does not consult the database, so it
        /// reflects local edits that have not yet been saved.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_17d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._17d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_17d5Null() {
            this[this.tableEmployeeAttendance._17d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_16d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._16d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_16d5Null() {
            // After RejectChanges on a Modified row, a value that was cleared here comes back.
            // Code that must keep the null has to call AcceptChanges or save first.
            this[this.tableEmployeeAttendance._16d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_15d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._15d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_15d5Null() {
            this[this.tableEmployeeAttendance._15d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_14d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._14d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_14d5Null() {
            this[this.tableEmployeeAttendance._14d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Each helper uses the table field captured in the row, so a row moved into another table
        /// through ImportRow is tested against the new row's own table.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_13d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._13d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_13d5Null() {
            this[this.tableEmployeeAttendance._13d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_12d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._12d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_12d5Null() {
            // DBNull set on a detached row is kept when the row is added, and the added row then
            // starts in the Added state with the null already in place.
            this[this.tableEmployeeAttendance._12d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_11d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._11d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_11d5Null() {
            this[this.tableEmployeeAttendance._11d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_10d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._10d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_10d5Null() {
            this[this.tableEmployeeAttendance._10d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Callers reading several columns can test each one here and skip only the nulls, since a
        /// null in one column says nothing about the others.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_9d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._9d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_9d5Null() {
            this[this.tableEmployeeAttendance._9d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_8d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._8d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_8d5Null() {
            // Events raised by this assignment report the column and the proposed DBNull value, so
            // handlers can tell this clear apart from changes to other columns.
            this[this.tableEmployeeAttendance._8d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_7d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._7d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_7d5Null() {
            this[this.tableEmployeeAttendance._7d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_6d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._6d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_6d5Null() {
            this[this.tableEmployeeAttendance._6d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// This test returns true both for a value cleared through the setter and for a null loaded
        /// from the data source, because both are stored as DBNull.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_5d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._5d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_5d5Null() {
            this[this.tableEmployeeAttendance._5d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_4d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._4d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_4d5Null() {
            this[this.tableEmployeeAttendance._4d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The column lookup goes through tableEmployeeAttendance on each call, so the helper
        /// always uses the table's current column object.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_3d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._3d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_3d5Null() {
            this[this.tableEmployeeAttendance._3d5Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_2d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._2d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_2d5Null() {
            this[this.tableEmployeeAttendance._2d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// This test gives the same answer whether the null came from loading the data or from
        /// Set_1d5Null, because both are stored as DBNull.Value.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_1d5Null() {
            return this.IsNull(this.tableEmployeeAttendance._1d5Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_1d5Null() {
            // This is the last helper with the d5 suffix. The block that follows uses the d3
            // suffix and keeps the same Is and Set pattern.
            this[this.tableEmployeeAttendance._1d5Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The d3 names run downward from _31d3. As in the blocks above, each pair reads and writes
        /// only its own column and does not touch the neighbouring ones.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_31d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._31d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_31d3Null() {
            // The setter raises no column or row events when it throws on a column that refuses
            // DBNull, and the row keeps its previous value and state.
            this[this.tableEmployeeAttendance._31d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_30d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._30d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_30d3Null() {
            this[this.tableEmployeeAttendance._30d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_29d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._29d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_29d3Null() {
            this[this.tableEmployeeAttendance._29d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_28d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._28d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_28d3Null() {
            this[this.tableEmployeeAttendance._28d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Worked trace: an Unchanged row holds a value here. Set_27d3Null makes the state
        /// Modified, Is_27d3Null returns true, and GetChanges on the table now returns this row.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_27d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._27d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_27d3Null() {
            this[this.tableEmployeeAttendance._27d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_26d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._26d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_26d3Null() {
            this[this.tableEmployeeAttendance._26d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// The test can be used before reading a Proposed value inside BeginEdit, since it sees the
        /// same version that the indexer returns during the edit.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_25d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._25d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_25d3Null() {
            this[this.tableEmployeeAttendance._25d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_24d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._24d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_24d3Null() {
            this[this.tableEmployeeAttendance._24d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Clearing this column does not delete the row or change any other column. Only this
        /// single value and the row state move.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_23d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._23d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_23d3Null() {
            this[this.tableEmployeeAttendance._23d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_22d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._22d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_22d3Null() {
            this[this.tableEmployeeAttendance._22d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_21d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._21d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_21d3Null() {
            this[this.tableEmployeeAttendance._21d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_20d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._20d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_20d3Null() {
            this[this.tableEmployeeAttendance._20d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// After EndEdit commits a DBNull that passed the AllowDBNull check, the test reports true
        /// until another value is assigned or the change is rejected.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_19d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._19d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_19d3Null() {
            this[this.tableEmployeeAttendance._19d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_18d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._18d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_18d3Null() {
            this[this.tableEmployeeAttendance._18d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_17d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._17d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_17d3Null() {
            this[this.tableEmployeeAttendance._17d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_16d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._16d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_16d3Null() {
            this[this.tableEmployeeAttendance._16d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// If the column is the target of a unique constraint, storing DBNull here is checked by
        /// that constraint like any other value when the edit commits.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_15d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._15d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_15d3Null() {
            this[this.tableEmployeeAttendance._15d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_14d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._14d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_14d3Null() {
            this[this.tableEmployeeAttendance._14d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_13d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._13d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_13d3Null() {
            this[this.tableEmployeeAttendance._13d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_12d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._12d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_12d3Null() {
            this[this.tableEmployeeAttendance._12d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// A DataView whose RowStateFilter shows ModifiedCurrent includes a formerly Unchanged row
        /// after this setter runs, and shows the DBNull in this column.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_11d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._11d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_11d3Null() {
            this[this.tableEmployeeAttendance._11d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_10d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._10d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_10d3Null() {
            this[this.tableEmployeeAttendance._10d3Column] = System.Convert.DBNull;
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_9d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._9d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_9d3Null() {
            this[this.tableEmployeeAttendance._9d3Column] = System.Convert.DBNull;
        }
        
        /// <summary>
        /// Test for the last column in this group. It uses the same null check through the owning
        /// table as every test above it.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public bool Is_8d3Null() {
            return this.IsNull(this.tableEmployeeAttendance._8d3Column);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public void Set_8d3Null() {
            // Final setter in the group: it assigns DBNull through the indexer with the same
            // events, row-state change and AllowDBNull rule as every setter above.
            this[this.tableEmployeeAttendance._8d3Column] = System.Convert.DBNull;
        }
    }
}
