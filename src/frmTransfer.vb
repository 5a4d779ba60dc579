' Moves an inventory quantity between the local Inventory row bound to this form and a matching
' row in a remote SQL Server database chosen by connection string. LoadandConnect narrows the
' local binding source to one part and preloads a default connection from the registry; a search
' then finds a remote row and keeps its UniqueID in txtRemDecription.Tag. A transfer changes the
' remote row first and the local row only after that succeeds, and each side also appends a
' Parts_Move row through RecordMovement. Connection strings can also be loaded from or saved to
' .ctx files.
Imports System.IO
Imports System.Text
Imports sstMainLookups
Imports sstModules

Public Class frmTransfer
    ''' <summary>
    ''' Holds at most 30 characters of the remote row's Location from the last successful search, or
    ''' "Location Unknown" when that column is null. It stays empty until a search finds a row, and
    ''' UpdateLocal passes it on to RecordMovement.
    ''' </summary>
    Dim Storage As String = ""

    ''' <summary>
    ''' Must run before the form is used, because it fills the whole Inventory table and then
    ''' filters bsInventory down to the single part whose UniqueID matches. GetSetting returns an
    ''' empty string when no default connection was ever saved.
    ''' </summary>
    Sub LoadandConnect(ByVal PartUID As Guid)
        Me.taInventory.Fill(Me.MCMainDataSet.Inventory)
        Me.bsInventory.Filter = "UniqueID = '" & PartUID.ToString & "'"
        txtConnection.Text = GetSetting("MCSQL", "Connection", "Default", "")
    End Sub

    Private Sub btnConnection_Click(sender As Object, e As EventArgs) Handles btnConnection.Click
        ' The dialog builds the connection string; on anything but OK, the existing text is kept.
        Dim Connect As New SQL_Connection_Dialog.SQL_Connection_Dialog

        Connect.Title = "SQL Express Connection"
        If Connect.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtConnection.Text = Connect.ConnectionString
        End If

        Connect = Nothing
    End Sub

    ''' <summary>
    ''' Clearing the Tag matters: btnPerformTransfer_Click treats a Nothing Tag as "no remote
    ''' match", so stale IDs cannot be reused after a failed search.
    ''' </summary>
    Private Sub ClearFields()
        txtRemDecription.Text = ""
        txtRemDecription.Tag = Nothing
        txtRemInStock.Text = ""
        txtRemManufactuer.Text = ""
        txtRemPartNo.Text = ""
        txtRemReference.Text = ""
        txtRemUnitType.Text = ""
    End Sub

    ''' <summary>
    ''' Looks up one remote Inventory row and copies its fields into the read-only remote boxes.
    ''' </summary>
    Private Sub FindMatch()
        Dim cmd As System.Data.SqlClient.SqlCommand
        Dim conn As System.Data.SqlClient.SqlConnection
        Dim sqlReader As System.Data.SqlClient.SqlDataReader
        Dim strField As String = "PartNo"
        Dim strSearch As String = txtLocalPartNo.Text
        Dim sqlString As String
        Dim strConn As String

        ' Combo index 1 searches Description and index 2 searches Reference; any other index,
        ' including 0 or no selection, keeps PartNo.
        If cboSearchField.SelectedIndex = 1 Then
            strField = "Description"
            strSearch = txtLocalDescription.Text
        ElseIf cboSearchField.SelectedIndex = 2 Then
            strField = "Reference"
            strSearch = txtLocalReference.Text
        End If
        ' Only the three literal column names can reach the SQL text, while the typed value always
        ' goes in as the @SearchValue parameter.
        sqlString = "SELECT * FROM Inventory WHERE " & strField & " = @SearchValue"
        strConn = txtConnection.Text

        ' If opening fails, the method returns here, so the second block's Finally never runs
        ' against an unopened connection.
        Try
            conn = New System.Data.SqlClient.SqlConnection(strConn)
            conn.Open()
        Catch ex As Exception
            ClearFields()
            MessageBox.Show(ex.Message + vbCrLf & vbCrLf & sqlString & vbCrLf & strConn, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            cmd = New System.Data.SqlClient.SqlCommand(sqlString, conn)
            cmd.Parameters.AddWithValue("@SearchValue", strSearch)
            sqlReader = cmd.ExecuteReader()
            ' Fields are cleared only after the query ran, and only the first returned row is
            ' read; further rows with the same value are ignored.
            ClearFields()
            If sqlReader.HasRows Then
                sqlReader.Read()

                If Not IsDBNull(sqlReader("Reference")) Then txtRemReference.Text = sqlReader("Reference")
                If Not IsDBNull(sqlReader("Description")) Then txtRemDecription.Text = sqlReader("Description")
                If Not IsDBNull(sqlReader("Manufacturer")) Then txtRemManufactuer.Text = sqlReader("Manufacturer")
                If Not IsDBNull(sqlReader("PartNo")) Then txtRemPartNo.Text = sqlReader("PartNo")

                If Not IsDBNull(sqlReader("InStockQty")) Then txtRemInStock.Text = sqlReader("InStockQty").ToString
                If Not IsDBNull(sqlReader("UnitType")) Then txtRemUnitType.Text = sqlReader("UnitType")
                ' This GUID is what btnPerformTransfer_Click later hands to UpdateRemote as the
                ' remote row's key.
                txtRemDecription.Tag = sqlReader("UniqueID")
                If Not IsDBNull(sqlReader("Location")) Then
                    ' Mid keeps the first 30 characters, so a 45-character location is cut to 30,
                    ' while a shorter one is kept whole.
                    Storage = Mid(sqlReader("Location"), 1, 30)
                Else
                    Storage = "Location Unknown"
                End If

            Else
                ' The message fills the description, but Tag stays Nothing, so a transfer is still
                ' refused.
                txtRemDecription.Text = "No matching record found"
            End If
        Catch ex As Exception
            ClearFields()
            MessageBox.Show(ex.Message + vbCrLf & vbCrLf & sqlString & vbCrLf & strConn, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' close the reader and the connection
            If sqlReader IsNot Nothing Then sqlReader.Close()
            conn.Close()
        End Try
    End Sub

    Private Sub frmTransfer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub rbOpen_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbOpen.ItemClick
        OpenFile(True)
    End Sub
    ''' <summary>
    ''' With EraseOld True, a non-blank connection is replaced only after a Yes answer; No or a
    ''' cancelled dialog leaves it untouched.
    ''' </summary>
    Private Sub OpenFile(EraseOld As Boolean)
        With OpenFileDialog1
            .InitialDirectory = "C:\Maintenance Coordinator NET"
            .CheckFileExists = True
            .FileName = ""
            .Multiselect = False
            .ShowReadOnly = False
            .Filter = "Connection Files (*.ctx)|*.ctx"
        End With

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If EraseOld And Trim(txtConnection.Text) <> "" Then
                If MessageBox.Show("Do you want to overwrite the existing connection?", "Open Connection", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    txtConnection.Text = ""
                Else
                    Exit Sub
                End If
            End If
        Else
            Exit Sub
        End If

        Try
            Using sourceStream As FileStream = File.Open(OpenFileDialog1.FileName, FileMode.Open)
                ' An upper bound of 1024 gives 1025 bytes per read.
                Dim buffer As Byte() = New Byte(1024) {}
                Dim utf8Decoder As New UTF8Encoding(True)
                Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)

                While bytesRead > 0
                    ' SelectedText inserts at the caret, replacing any selection, so after the box
                    ' was cleared the result is exactly the file's text.
                    txtConnection.SelectedText = utf8Decoder.GetString(buffer, 0, bytesRead)
                    bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                End While
            End Using
        Catch Ex As Exception
            MessageBox.Show("The selected file could not be opened." + vbCrLf + Ex.Message, "Open File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the trimmed connection text to a chosen .ctx file as UTF-8 bytes.
    ''' </summary>
    Private Sub SaveFile()
        Dim fileNo As Integer

        With SaveFileDialog1
            .InitialDirectory = "C:\Maintenance Coordinator NET"
            .Filter = "Connection Files (*.ctx)|*.ctx"
            .FilterIndex = 1
            .OverwritePrompt = True
        End With

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Create or empty the output file.
            fileNo = FreeFile()
            Try
                ' Opening in Output mode creates or truncates the file. This is needed because the
                ' FileStream below uses FileMode.Open, which does not truncate, so a shorter
                ' string would otherwise leave old trailing bytes.
                FileOpen(fileNo, SaveFileDialog1.FileName, OpenMode.Output)
            Catch Ex As Exception
                MessageBox.Show("The selected file could not be saved." + vbCrLf + Ex.Message, "Save File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Finally
                ' FileClose runs on both paths, including just before the Exit Sub on failure.
                FileClose(fileNo)
            End Try
            ' Open stream to output file. 
            Using sourceStream As FileStream = File.Open(SaveFileDialog1.FileName, FileMode.Open, FileAccess.Write, FileShare.None)

                ' Encode the array using the data of the string; then write the stream.
                Dim utf8Encoder As New UTF8Encoding(True)
                ' GetBytes emits no byte-order mark, so the file holds only the text's bytes.
                Dim encodedBytes As Byte() = utf8Encoder.GetBytes(Trim(txtConnection.Text))
                sourceStream.Write(encodedBytes, 0, encodedBytes.Length)
            End Using
        End If
    End Sub

    Private Sub rbFileSave_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbFileSave.ItemClick
        SaveFile()
    End Sub

    Private Sub rbSetDefault_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbSetDefault.ItemClick
        ' This is the value LoadandConnect reads back the next time the form is loaded.
        SaveSetting("MCSQL", "Connection", "Default", Trim(txtConnection.Text))
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' A blank connection stops the search before any connection attempt.
        If Trim(txtConnection.Text) = "" Then
            MessageBox.Show("There is no connection setup. Action aborted", "Find Match", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            FindMatch()
        End If
    End Sub

    Private Sub rbRemoteConnect_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbRemoteConnect.ItemClick
        btnConnection.PerformClick()
    End Sub

    Private Sub rbClose_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbClose.ItemClick
        ' Hide rather than Close keeps the form instance, so the caller can still read
        ' DialogResult.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Loads the remote row by UniqueID, then adds or subtracts Qty from InStockQty and writes it
    ''' back. For example, stock 10 with Qty 3 becomes 13 ("Transfer In") or 7 ("Transfer Out"). It
    ''' returns True once the update succeeds; any error is shown and yields False.
    ''' </summary>
    Private Function UpdateRemote(strConn As String, UID As Guid, Qty As Integer, AddQty As Boolean) As Boolean
        Dim sqlSelect As String
        Dim dataAdapter As System.Data.SqlClient.SqlDataAdapter
        Dim sqlFilter As String
        Dim cb As System.Data.SqlClient.SqlCommandBuilder
        Dim FullData As DataSet
        Dim FilteredData As DataRow()
        Dim curCount As Double
        Dim OpCode As String
        Dim Result As Boolean = False
        Dim tmpStorage As String = "Location Unknown"

        ' The command builder below derives its UPDATE from this SELECT, so the query must stay a
        ' single-table select that includes the key column.
        sqlSelect = "SELECT * FROM Inventory WHERE UniqueID = '" & UID.ToString & "'"
        dataAdapter = New System.Data.SqlClient.SqlDataAdapter(sqlSelect, strConn)
        FullData = New DataSet("Inventory")

        Try
            dataAdapter.Fill(FullData, "Inventory")
            sqlFilter = "UniqueID = '" & UID.ToString & "'"
            FilteredData = FullData.Tables("Inventory").Select(sqlFilter)
            ' If no remote row matches, indexing element 0 throws, the catch shows the message,
            ' and False is returned, so the local side is left unchanged.
            FilteredData(0).BeginEdit()

            OpCode = "Transfer Out"
            curCount = FilteredData(0).Item("InStockQty")
            If AddQty Then
                curCount += Qty
                OpCode = "Transfer In"
            Else
                curCount -= Qty
            End If
            If Not IsDBNull(FilteredData(0).Item("Location")) Then
                ' DataRow column lookup falls back to a case-insensitive match, so "LOcation"
                ' reads the Location column.
                tmpStorage = Mid(FilteredData(0).Item("LOcation"), 1, 30)
            End If
            FilteredData(0).Item("InStockQty") = curCount

            FilteredData(0).EndEdit()
            cb = New System.Data.SqlClient.SqlCommandBuilder(dataAdapter)

            dataAdapter.UpdateCommand = cb.GetUpdateCommand()
            dataAdapter.Update(FullData, "Inventory")
            FullData.AcceptChanges()
            ' Result is set before RecordMovement, so a failure while logging the movement still
            ' returns True after showing its message.
            Result = True

            ' The location text is passed in RecordMovement's fifth position, which is the
            ' UserName parameter.
            RecordMovement(strConn, UID, OpCode, Qty, tmpStorage)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update Remote (Save)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Checks run in order: the amount must be at least 1, a remote match must exist, and the two
    ''' connection strings must differ as exact text.
    ''' </summary>
    Private Sub btnPerformTransfer_Click(sender As Object, e As EventArgs) Handles btnPerformTransfer.Click
        Dim strRet As String

        ' Val turns the editor value into a number, so 0.6 is refused here even though it would
        ' round to 1 later.
        If Val(Me.calTranferAmt.EditValue) < 1 Then
            MessageBox.Show("The transfer amount can not be less than one.", "Perform Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf Trim(txtRemDecription.Text) = "" Or txtRemDecription.Tag Is Nothing Then
            MessageBox.Show("It appears that you are not connected to a remote database, or no matching record was found.", "Perform Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' This is a plain string comparison, so the same server written differently is not
        ' detected.
        If MainConnect() = Trim(txtConnection.Text) Then
            MessageBox.Show("The source and designation connections are the same. Action aborted", "Perform Transfer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Index 0 is "Transfer Local to Remote": the remote row gains the quantity and the local
        ' row loses it. The amount becomes an Integer with banker's rounding, so 2.5 moves 2 and
        ' 3.5 moves 4. The local row changes only when the remote one did.
        If Me.cboTransferType.SelectedIndex = 0 Then
            If Not UpdateRemote(txtConnection.Text, txtRemDecription.Tag, Me.calTranferAmt.EditValue, True) Then Exit Sub
            UpdateLocal(Me.calTranferAmt.EditValue, False)
        Else
            If Not UpdateRemote(txtConnection.Text, txtRemDecription.Tag, Me.calTranferAmt.EditValue, False) Then Exit Sub
            UpdateLocal(Me.calTranferAmt.EditValue, True)
        End If

        ' Call the btnSearch_Click event to reset the values in remote values. They should have already been updated, and this will confirm.
        btnSearch.PerformClick()

        strRet = "Transfer is complete. You may need to 'Refresh' the main inventory database to see the changes"
        MessageBox.Show(strRet, "Transfer Inventory", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    ''' <summary>
    ''' Applies the change to the current row of bsInventory, which LoadandConnect limited to one
    ''' part. With no rows, nothing is updated or logged.
    ''' </summary>
    Private Sub UpdateLocal(Qty As Integer, AddQty As Boolean)
        Dim drv As DataRowView
        Dim curCount As Double
        Dim OpCode As String

        If bsInventory.Count > 0 Then
            drv = CType(bsInventory.Current, DataRowView)
            curCount = drv.Item("InStockQty")
            OpCode = "Transfer Out"
            ' In a single-line If, both statements joined by the colon belong to Then; the Else
            ' only subtracts, leaving OpCode as "Transfer Out".
            If AddQty Then curCount += Qty : OpCode = "Transfer In" Else curCount -= Qty
            drv.Item("InStockQty") = curCount
            bsInventory.EndEdit()
            ' The table adapter writes the edited row back to the main database.
            taInventory.Update(Me.MCMainDataSet.Inventory)
            ' As on the remote side, Storage goes into RecordMovement's UserName position.
            RecordMovement(MainConnect, drv.Item("UniqueID"), OpCode, Qty, Storage)

        End If

    End Sub

    ''' <summary>
    ''' Reports use the current part and the same connection, transfer type and amount a transfer
    ''' would use; CInt rounds the amount half to even.
    ''' </summary>
    Private Sub rbReport_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbReport.ItemClick
        Dim drv As DataRowView
        If bsInventory.Count > 0 Then
            drv = CType(bsInventory.Current, DataRowView)
            TransferReport(drv.Item("UniqueID"), txtConnection.Text, cboTransferType.SelectedIndex, CInt(calTranferAmt.Value), True, "")
        End If
    End Sub

    ''' <summary>
    ''' The report is written to a fixed file path, and that path is then given to the mail composer
    ''' as the attachment.
    ''' </summary>
    Private Sub rbMailReport_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbMailReport.ItemClick
        Dim drv As DataRowView
        Dim tmpFile As String
        Dim newMail As SSTMail.clsMail

        If bsInventory.Count > 0 Then
            tmpFile = "C:\Maintenance Coordinator NET\TranReport.pdf"
            drv = CType(bsInventory.Current, DataRowView)
            TransferReport(drv.Item("UniqueID"), txtConnection.Text, cboTransferType.SelectedIndex, CInt(calTranferAmt.Value), False, tmpFile)

            newMail = New SSTMail.clsMail
            newMail.ShowComposer(MainConnect, "", "Inventory Transfer", "Inventory Transfer Report is attached", tmpFile)
            newMail = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Appends one Parts_Move row for the part. Fill loads the part's existing rows, which also
    ''' supplies the schema for NewRow and the builder. Nothing here catches exceptions, so they
    ''' reach the caller.
    ''' </summary>
    Private Function RecordMovement(strConn As String, Part_ID As Guid, ActType As String, ActQty As Integer, Optional UserName As String = "", Optional Account As String = "", Optional DocID As String = "") As Boolean
        Dim sqlSelect As String
        Dim dataAdapter As System.Data.SqlClient.SqlDataAdapter
        Dim cb As System.Data.SqlClient.SqlCommandBuilder
        Dim FullData As DataSet
        Dim NewRecord As DataRow
        Dim RetVal As Boolean

        sqlSelect = "SELECT * FROM Parts_Move WHERE ParentID = '" & Part_ID.ToString & "'"
        dataAdapter = New System.Data.SqlClient.SqlDataAdapter(sqlSelect, strConn)
        FullData = New DataSet("Parts_Move")

        ' The SELECT filters on ParentID only to load the schema and existing rows; the new row is
        ' added to this table.
        dataAdapter.Fill(FullData, "Parts_Move")
        RetVal = False
        NewRecord = FullData.Tables("Parts_Move").NewRow()
        'Prepare the new row for entry
        NewRecord.BeginEdit()
        With NewRecord
            .Item("MoveID") = Guid.NewGuid
            .Item("ParentID") = Part_ID
            .Item("ActivityType") = ActType
            .Item("UserName") = UserName
            ' The Date column gets short-date text of the current time, so the time of day is
            ' dropped.
            .Item("Date") = FormatDateTime(Now, vbShortDate)
            ' DocumentID is set only for non-blank DocID, and a string that is not a GUID throws
            ' FormatException.
            If Trim(DocID) <> "" Then .Item("DocumentID") = New Guid(DocID)
            .Item("Account") = Account
            .Item("UserName") = UserName
            .Item("Qty") = ActQty

        End With

        NewRecord.EndEdit()
        'Add the row to the table
        FullData.Tables("Parts_Move").Rows.Add(NewRecord)
        cb = New System.Data.SqlClient.SqlCommandBuilder(dataAdapter)
        'Export the update 
        dataAdapter.UpdateCommand = cb.GetUpdateCommand()
        ' The new row is in the Added state, so Update sends it as an INSERT that the command
        ' builder generates.
        dataAdapter.Update(FullData, "Parts_Move")
        'Save the changes
        FullData.AcceptChanges()

        Return RetVal
    End Function
End Class
