Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports eTimeTrackLiteLibrary.Data.Common
Imports eTimeTrackLiteLibrary.Data.Master

''' <summary>
''' Every routine is Shared and reports failure by writing to objError.Message rather than throwing.
''' Each one pairs setupDB at the start of its Try with UnloadDB in its Finally, so the connection
''' is released on success, on an exception and on an early Exit.
''' </summary>
Public Class CanteenItemManagement
    Inherits DatabaseConnection

    Public Shared Sub AddCanteenItem(ByRef objCanteenItem As CanteenItem, ByRef objError As ErrorObj)
        ' Validation runs before setupDB here and opens and closes its own connection for the
        ' duplicate check. Any non-empty message returns before the insert is attempted.
        objError.Message = ValidateCanteenItem(objCanteenItem)
        If Not objError.Message = "" Then Exit Sub
        Dim objOleDbDataReader As OleDbDataReader
        Dim objOleDbCommand As OleDbCommand
        Try
            setupDB()
            ' OleDb binds "?" placeholders by position, not by parameter name. The five
            ' AddWithValue calls below must therefore stay in the same order as the column list.
            objOleDbCommand = New OleDbCommand("Insert into CanteenItems(CanteenItemName,CanteenItemCode,CanteenItemSName,EmployeeContribution,EmployerContribution) values(?,?,?,?,?)")
            objOleDbCommand.Parameters.AddWithValue("CanteenItemName", Trim(objCanteenItem.CanteenItemName))
            objOleDbCommand.Parameters.AddWithValue("CanteenItemCode", Trim(objCanteenItem.CanteenItemCode))
            objOleDbCommand.Parameters.AddWithValue("CanteenItemSName", Trim(objCanteenItem.CanteenItemSName))
            objOleDbCommand.Parameters.AddWithValue("EmployeeContribution", Trim(objCanteenItem.EmployeeContribution))
            objOleDbCommand.Parameters.AddWithValue("EmployerContribution", Trim(objCanteenItem.EmployerContribution))
            MyExecuteNonQuery(objOleDbCommand)
            ' The new key is taken as the largest CanteenItemId in the table, read right after the
            ' insert on the same setup. This relies on the insert having produced the highest id.
            objOleDbCommand = New OleDbCommand("Select max(CanteenItemId) From CanteenItems")
            objOleDbDataReader = MyExecuteReader(objOleDbCommand)
            ' If the query returns no row, CanteenItemId keeps whatever value the caller passed
            ' in.
            If objOleDbDataReader.Read Then
                objCanteenItem.CanteenItemId = objOleDbDataReader.Item(0)
            End If
            objOleDbDataReader.Close()

        Catch ex As Exception
            ' A failure after the insert has run, such as while reading the new id, still reports
            ' an error even though the row was written.
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try

    End Sub

    Public Shared Sub UpdateCanteenItem(ByRef objCanteenItem As CanteenItem, ByRef objError As ErrorObj)
        ' The duplicate check inside validation excludes this item's own CanteenItemId. Saving an
        ' item with its names and code unchanged therefore passes.
        objError.Message = ValidateCanteenItem(objCanteenItem)
        If Not objError.Message = "" Then Exit Sub
        Try
            setupDB()
            Dim objOleDbCommand As OleDbCommand
            ' The id is concatenated into the SQL while the five field values are bound
            ' positionally. If no row has this id, nothing changes; the affected-row result is not
            ' inspected, so no error is reported.
            objOleDbCommand = New OleDbCommand("Update  CanteenItems set CanteenItemName=?, CanteenItemCode=?,CanteenItemSName= ?,EmployeeContribution= ? ,EmployerContribution= ? where CanteenItemId=  " & objCanteenItem.CanteenItemId & "")
            objOleDbCommand.Parameters.AddWithValue("CanteenItemName", Trim(objCanteenItem.CanteenItemName))
            objOleDbCommand.Parameters.AddWithValue("CanteenItemCode", Trim(objCanteenItem.CanteenItemCode))
            objOleDbCommand.Parameters.AddWithValue("CanteenItemSName", Trim(objCanteenItem.CanteenItemSName))
            objOleDbCommand.Parameters.AddWithValue("EmployeeContribution", Trim(objCanteenItem.EmployeeContribution))
            objOleDbCommand.Parameters.AddWithValue("EmployerContribution", Trim(objCanteenItem.EmployerContribution))
            MyExecuteNonQuery(objOleDbCommand)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try

    End Sub

    ''' <summary>
    ''' No validation or existence check is done. An id that matches no row leaves the table
    ''' unchanged without setting objError.
    ''' </summary>
    Public Shared Sub DeleteCanteenItem(ByRef CanteenItemId As Integer, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objOleDbCommand As OleDbCommand = New OleDbCommand("Delete From CanteenItems where CanteenItemId= " & CanteenItemId & "")
            MyExecuteNonQuery(objOleDbCommand)
        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' Rows are appended to the caller's existing list, which is not cleared first. No ORDER BY is
    ''' given, so the order is whatever the database returns.
    ''' </summary>
    Public Shared Sub GetCanteenItemNamesList(ByRef objCanteenItemList As ArrayList, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objOleDbDataReader As OleDbDataReader
            Dim objOleDbCommand As OleDbCommand = New OleDbCommand
            Dim objRecordList As RecordList
            With objOleDbCommand
                .CommandText = "select * from CanteenItems "
            End With
            objOleDbDataReader = MyExecuteReader(objOleDbCommand)
            While objOleDbDataReader.Read
                objRecordList = New RecordList()
                ' Id carries the item code, not CanteenItemId, and Name carries the short name.
                ' Consumers of this list therefore key on codes.
                objRecordList.Id = objOleDbDataReader.Item("CanteenItemCode")
                objRecordList.Name = objOleDbDataReader.Item("CanteenItemSName")
                objCanteenItemList.Add(objRecordList)
                objRecordList = Nothing
            End While

            ' Exit Sub inside Try still runs the Finally block, so UnloadDB is called.
            Exit Sub

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' The caller supplies CanteenItemId; the other fields are filled from the matching row. If no
    ''' row matches, the object is left as it was and objError is not set.
    ''' </summary>
    Public Shared Sub GetCanteenItemDetailsById(ByRef objCanteenItem As CanteenItem, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objOleDbDataReader As OleDbDataReader
            Dim objOleDbCommand As OleDbCommand = New OleDbCommand
            With objOleDbCommand
                .CommandText = "select * from CanteenItems where CanteenItemId= " & objCanteenItem.CanteenItemId
            End With
            objOleDbDataReader = MyExecuteReader(objOleDbCommand)
            If objOleDbDataReader.Read Then
                ' Item returns Object, and with Option Strict Off each value is converted
                ' implicitly to the property's type.
                objCanteenItem.CanteenItemName = objOleDbDataReader.Item("CanteenItemName")
                objCanteenItem.CanteenItemCode = objOleDbDataReader.Item("CanteenItemCode")
                objCanteenItem.CanteenItemSName = objOleDbDataReader.Item("CanteenItemSName")
                objCanteenItem.EmployeeContribution = objOleDbDataReader.Item("EmployeeContribution")
                objCanteenItem.EmployerContribution = objOleDbDataReader.Item("EmployerContribution")
            End If
            Exit Sub

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub

    ''' <summary>
    ''' The whole table is loaded, sorted by short name. The caller receives the default view of the
    ''' first table, which it can re-sort or filter without another query.
    ''' </summary>
    Public Shared Sub GetCanteenItemDetails(ByRef objdataView As DataView, ByRef objError As ErrorObj)
        Try
            setupDB()
            Dim objOleDbCommand As OleDbCommand = New OleDbCommand
            With objOleDbCommand
                .CommandText = "select * from CanteenItems order By CanteenItemSName"
            End With
            Dim myDataSet As New DataSet
            MyFill(objOleDbCommand, myDataSet) 'fill the data set by the current data in the database
            ''now obtain the dataview from the data set
            objdataView = myDataSet.Tables(0).DefaultView
            Exit Sub

        Catch ex As Exception
            objError.Message = ex.Message
        Finally
            UnloadDB()
        End Try
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order and only the first failure's message is returned. For example, a
    ''' blank name and a blank code yield only the name message. An empty string means the item is
    ''' valid, which Add and Update test for.
    ''' </summary>
    Public Shared Function ValidateCanteenItem(ByVal objCanteenItem As CanteenItem) As String
        If Trim(objCanteenItem.CanteenItemName) = "" Then
            ValidateCanteenItem = "Please enter Canteen Item Name."
        ElseIf Len(objCanteenItem.CanteenItemName) > 250 Then
            ValidateCanteenItem = "Please enter Canteen Item Name with less than 250 characters."
        ElseIf Trim(objCanteenItem.CanteenItemCode) = "" Then
            ValidateCanteenItem = "Please enter Item code."
        ElseIf Trim(objCanteenItem.CanteenItemSName) = "" Then
            ValidateCanteenItem = "Please enter Item Short Name."
        ElseIf Len(objCanteenItem.CanteenItemCode) > 50 Then
            ValidateCanteenItem = "Please enter Item code with less than 50 characters."
        ElseIf Not eTimeTrackLiteLibrary.Utilities.CommonFunctions.ValidateNumeric(objCanteenItem.CanteenItemCode) Then
            ValidateCanteenItem = "Please Enter Employee Canteen Item Code is Numeric only."
        ElseIf Not eTimeTrackLiteLibrary.Utilities.CommonFunctions.ValidateNumeric(objCanteenItem.EmployeeContribution) Then
            ValidateCanteenItem = "Please Enter Employee Contirbution is Numeric only."
        ElseIf Not eTimeTrackLiteLibrary.Utilities.CommonFunctions.ValidateNumeric(objCanteenItem.EmployerContribution) Then
            ValidateCanteenItem = "Please Enter Employer Contribution  is Numeric only."
        Else
            ' The database is reached only when every field check above has passed.
            Dim objOleDbDataReader As OleDbDataReader
            Dim objOleDbCommand As OleDbCommand
            Try
                setupDB()
                ' Any other row matching on name, code or short name counts as a duplicate. The <>
                ' filter leaves out the item's own row so that updates are not rejected by
                ' themselves.
                objOleDbCommand = New OleDbCommand("Select CanteenItemId From CanteenItems Where ( CanteenItemName=  ? or CanteenItemCode=  ? or CanteenItemSName=  ?) and CanteenItemId <> " & objCanteenItem.CanteenItemId)
                objOleDbCommand.Parameters.AddWithValue("CanteenItemName", Trim(objCanteenItem.CanteenItemName))
                objOleDbCommand.Parameters.AddWithValue("CanteenItemCode", Trim(objCanteenItem.CanteenItemCode))
                objOleDbCommand.Parameters.AddWithValue("CanteenItemSName", Trim(objCanteenItem.CanteenItemSName))
                objOleDbDataReader = MyExecuteReader(objOleDbCommand)
                ' One matching row is enough to reject the item; the reader is not scanned
                ' further.
                If objOleDbDataReader.Read Then
                    ValidateCanteenItem = "Canteen Item Name or Code already exists."
                    Exit Function
                End If
            Catch ex As Exception
                ' A database error is returned as the validation message. Callers then stop
                ' exactly as they would for a rule failure.
                ValidateCanteenItem = ex.Message
                Exit Function

            Finally
                ' Finally runs even after Exit Function, so the connection opened for this check
                ' is always unloaded.
                UnloadDB()
            End Try
            ' This line is reached only when no conflicting row was found.
            ValidateCanteenItem = ""
        End If
    End Function

End Class
