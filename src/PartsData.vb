''' <summary>
''' Provides data access for the parts database, taking its connection string from application
''' settings through MainConnect, except GetDBImage, whose caller passes one in. MainDataReader and
''' rptMainDataReader return readers that are still open and close their connection when the caller
''' closes them. PostMainChanges saves a DataSet table through insert, update and delete commands
''' built from a SELECT of that table, and PartsMovement uses it to save a single new Parts_Move
''' row. The delete functions share one pattern: fill a DataTable with the matching rows, run a
''' parameterised DELETE on a second connection, then call the adapter's Update. DeletePartRecord
''' runs the six DelALL_ functions in turn to clear rows that reference one ID across six tables.
''' </summary>
Module PartsData
    ''' <summary>
    ''' Central source of the connection string, so changing the setting redirects every helper here
    ''' except GetDBImage.
    ''' </summary>
    Public Function MainConnect() As String
        Return My.Settings.MCMainConnectionString
    End Function

    ''' <summary>
    ''' Returns an open reader for strSql, or Nothing when the connection cannot be opened; the
    ''' caller must close the reader to release the connection.
    ''' </summary>
    Public Function MainDataReader(ByVal strSql As String) As SqlClient.SqlDataReader
        Dim strMessage As String = "Bad SQL statement. Could not retreive information." & vbCrLf & vbCrLf & strSql
        Dim DReader As SqlClient.SqlDataReader = Nothing
        ' The message is only a warning: execution continues, and the blank statement then fails
        ' at ExecuteReader and is rethrown to the caller.
        If Trim(strSql) = "" Then MessageBox.Show(strMessage, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Dim strConnection As String = MainConnect()
        Dim oConnection As New SqlClient.SqlConnection(strConnection)
        Try
            oConnection.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Exit Function leaves the unset return value, so the caller receives Nothing and must
            ' check for it before reading.
            Exit Function
        End Try
        Dim oCommand As New SqlClient.SqlCommand(strSql, oConnection)
        ' The reader needs the connection to stay open while rows are read, so the connection is
        ' closed with the reader, or here when the statement fails.
        Try
            DReader = oCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            oConnection.Close()
            ' The original exception goes up unchanged; unlike a failed Open, a failed statement
            ' shows no message here.
            Throw
        End Try
        Return DReader
    End Function

    ''' <summary>
    ''' Wraps MainDataReader for reports and returns a reader only when the query yields at least
    ''' one row; in every other case the user sees a message and the result is Nothing.
    ''' </summary>
    Public Function rptMainDataReader(ByVal rptSql As String, Optional ByVal HideFeedback As Boolean = False) As SqlClient.SqlDataReader
        Dim rptMessage As String = "Bad Report SQL statement. Could not create report." & vbCrLf & vbCrLf & rptSql
        Dim DReader As SqlClient.SqlDataReader = Nothing
        If Trim(rptSql) = "" Then MessageBox.Show(rptMessage, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Try
            DReader = MainDataReader(rptSql)
            ' When MainDataReader has returned Nothing after a failed Open, this call throws, and
            ' the Catch below shows a second message and returns Nothing.
            If Not DReader.HasRows Then
                MessageBox.Show("Insufficient data available to create the report. Action aborted", "Create Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Closing the reader also closes its connection, because MainDataReader opened it
                ' with CommandBehavior.CloseConnection.
                DReader.Close()
                Exit Function
            End If
        Catch ex As Exception
            ' Exceptions rethrown from MainDataReader, such as a bad statement, end here, so
            ' callers never see them.
            MsgBox(ex.Message & vbCrLf & rptSql)
            Exit Function
        End Try
        Return DReader
    End Function

    ''' <summary>
    ''' Deletes the Attachments row with the given ID. Returns False if the DELETE command fails and
    ''' True otherwise. Exceptions from Fill or Open are not caught and reach the caller.
    ''' </summary>
    Public Function DeleteAttachment(ByVal AttachGuid As System.Guid) As Boolean
        DeleteAttachment = False
        Dim StrConn As String = MainConnect()
        ' The SELECT only has to establish that the row exists and provide one DataRow, so it
        ' reads only the key column.
        Dim Strsql As String = "SELECT AttachID FROM Attachments WHERE AttachID = '" & AttachGuid.ToString & "'"
        Dim Strdel As String = "DELETE Attachments WHERE AttachID = @AttachID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Attachments")
        oDataAdapter.Fill(oDataTable)
        ' This is a separate connection from the one the adapter opens and closes on its own
        ' during Fill.
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("AttachID_del", AttachGuid)
        ' Precondition: the ID must match a row. With an empty table this index throws before the
        ' delete runs, and the exception reaches the caller.
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            ' The row is removed in the database by this command. AcceptChanges afterwards leaves
            ' the filled copy marked Unchanged.
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Attachment Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            ' An error here is only shown to the user; the Finally closes the connection, and the
            ' function still returns True.
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Attachment Error 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes every Attachments row whose ParentID matches. Returns False when no row matches or
    ''' when the DELETE fails, and True otherwise.
    ''' </summary>
    Private Function DelALL_Attachments(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_Attachments = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Attachments WHERE ParentID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Attachments WHERE ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Attachments")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        ' An empty result ends the function with False without running the DELETE. This check is
        ' what separates the DelALL_ functions from the single-row deletes, which index row 0
        ' unchecked.
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        ' Only the first row is taken, but the DELETE works on ParentID. For example, if three
        ' attachments share ParentID G, the fill returns three rows and one statement removes all
        ' three.
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Attachments Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Attachments Error 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Saves the pending changes of the DataSet table named TableName to the database table of the
    ''' same name. Returns True when Update and AcceptChanges complete and False after showing any
    ''' exception.
    ''' </summary>
    Public Function PostMainChanges(ByVal TableName As String, ByVal ds As DataSet) As Boolean
        PostMainChanges = False
        Dim strConn As String = MainConnect()
        ' The trimmed name is used only in this SELECT; Update below looks up the DataSet table by
        ' the untrimmed name, so both must match exactly.
        Dim strSql As String = "SELECT * FROM " & Trim(TableName)
        Try
            Dim MainDataAdapt As New SqlClient.SqlDataAdapter(strSql, strConn)
            ' The builder reads the schema of the SELECT. Generating the update and delete
            ' commands needs a primary key or unique column in the table, otherwise the Get calls
            ' throw and the function returns False.
            Dim cmdBuilder As New SqlClient.SqlCommandBuilder(MainDataAdapt)
            MainDataAdapt.InsertCommand = cmdBuilder.GetInsertCommand
            MainDataAdapt.DeleteCommand = cmdBuilder.GetDeleteCommand
            MainDataAdapt.UpdateCommand = cmdBuilder.GetUpdateCommand
            ' A row that fails is marked with its error and the batch carries on, so only failures
            ' outside single rows, such as connection, table name or command building, reach the
            ' Catch.
            MainDataAdapt.ContinueUpdateOnError = True
            ' The adapter opens and closes its own connection from the connection string during
            ' this call.
            MainDataAdapt.Update(ds, TableName)
            ' Marks every row in the whole DataSet as Unchanged, including rows of other tables
            ' and any row flagged with an error during Update.
            ds.AcceptChanges()
            PostMainChanges = True
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Post Main Changes", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PostMainChanges = False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the Parts_Assign row with the given AssignID, using the same steps and return rules
    ''' as DeleteAttachment, including the need for a matching row.
    ''' </summary>
    Public Function DeletePartGroup(ByVal AssignID As Guid) As Boolean
        DeletePartGroup = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT * FROM Parts_Assign WHERE AssignID = '" & AssignID.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Assign WHERE AssignID = @AssignID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Assign")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("AssignID_del", AssignID)
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Part Group Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Part Group Error (submit)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Deletes every Parts_Assign row whose PartID equals the given ID. Despite the parameter name,
    ''' the match is on PartID; otherwise the steps and return rules follow DelALL_Attachments.
    ''' </summary>
    Private Function DelALL_Groups(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_Groups = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT PartID FROM Parts_Assign WHERE PartID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Assign WHERE PartID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Assign")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Groups Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Groups Error (post)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Records one stock movement for a part as a new Parts_Move row and returns the result of
    ''' saving it through PostMainChanges.
    ''' </summary>
    Public Function PartsMovement(ByVal Part_ID As Guid, ByVal ActType As String, ByVal ActQty As Integer, Optional ByVal UserName As String = "", Optional ByVal Account As String = "", Optional ByVal DocID As String = "") As Boolean
        PartsMovement = False
        ' A new, empty typed DataSet is used only as a container for this single row, so
        ' PostMainChanges sees exactly one Added row and sends one insert.
        Dim MoveTable As MCMainDataSet = New MCMainDataSet
        Dim MoveRow As DataRow = MoveTable.Tables("Parts_Move").NewRow

        With MoveRow
            .BeginEdit()
            .Item("MoveID") = System.Guid.NewGuid
            .Item("ParentID") = Part_ID
            .Item("ActivityType") = ActType
            .Item("UserName") = UserName
            ' Stores today's date as short-date text in the current culture, without a time part.
            .Item("Date") = FormatDateTime(Now(), DateFormat.ShortDate)
            ' DocumentID is set only when DocID is non-blank. Text that is not a valid GUID makes
            ' the Guid constructor throw, and that exception is not caught here.
            If Trim(DocID) <> "" Then .Item("DocumentID") = New Guid(DocID)
            .Item("Qty") = ActQty
            .Item("Account") = Account
            .Item("UserName") = UserName
            .EndEdit()
        End With
        MoveTable.Tables("Parts_Move").Rows.Add(MoveRow)
        ' The row state is Added, so Update in PostMainChanges runs the generated insert command
        ' for it.
        PartsMovement = PostMainChanges("Parts_Move", MoveTable)
    End Function

    ''' <summary>
    ''' Deletes the Parts_Move row with the given MoveID, following DeleteAttachment's steps and
    ''' return rules, including the need for a matching row.
    ''' </summary>
    Public Function DeletePartsMove(ByVal MoveID As Guid) As Boolean
        DeletePartsMove = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT * FROM Parts_Move WHERE MoveID = '" & MoveID.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Move WHERE MoveID = @MoveID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Move")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("MoveID_del", MoveID)
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Part Movement Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Part Movement Error (submit)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes a part's movements dated on or before endDate. For example, with ParentGuid G and
    ''' endDate D, rows of G on D itself are removed because the test is &lt;=, later rows of G
    ''' stay, and other parents' rows are untouched. Returns False when nothing matches.
    ''' </summary>
    Public Function DelRange_PartsMove(ByVal ParentGuid As System.Guid, ByVal endDate As String) As Boolean
        DelRange_PartsMove = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Move WHERE Date <= @Date_sel AND ParentID = @ParentID_sel"
        Dim Strdel As String = "DELETE Parts_Move WHERE Date <= @Date_del AND ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        ' endDate is sent as text, so the comparison with Date depends on SQL Server converting
        ' that text. The SqlClient parameter names work without the @ prefix.
        oDataAdapter.SelectCommand.Parameters.AddWithValue("Date_sel", endDate)
        oDataAdapter.SelectCommand.Parameters.AddWithValue("ParentID_sel", ParentGuid)
        Dim oDataTable As New DataTable("Parts_Move")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        delCmd.Parameters.AddWithValue("Date_del", endDate)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Move Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Move Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes every Parts_Move row of the given parent; it returns False when there are none and
    ''' otherwise follows DelALL_Attachments.
    ''' </summary>
    Private Function DelALL_PartsMove(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_PartsMove = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Move WHERE ParentID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Move WHERE ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Move")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Movements Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Movement Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes every Parts_Subs row of the given parent, with the same steps and results as
    ''' DelALL_Attachments.
    ''' </summary>
    Private Function DelALL_PartsSubs(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_PartsSubs = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Subs WHERE ParentID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Subs WHERE ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Subs")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Substitutions Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Substitutions Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes the Parts_Costs row with the given CostID; a matching row must exist, as in
    ''' DeleteAttachment.
    ''' </summary>
    Public Function DeletePartsCost(ByVal CostID As Guid) As Boolean
        DeletePartsCost = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT * FROM Parts_Costs WHERE CostID = '" & CostID.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Costs WHERE CostID = @CostID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Costs")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("CostID_del", CostID)
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Part Costs Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Part Costs Error (submit)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes every Parts_Costs row of the given parent; it returns False when there are none.
    ''' </summary>
    Private Function DelALL_PartsCosts(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_PartsCosts = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Costs WHERE ParentID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Costs WHERE ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Costs")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Costs Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Costs Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes a part's cost rows dated on or before endDate, with the same inclusive date test and
    ''' text parameter as DelRange_PartsMove.
    ''' </summary>
    Public Function DelRange_PartsCosts(ByVal ParentGuid As System.Guid, ByVal endDate As String) As Boolean
        DelRange_PartsCosts = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Costs WHERE Date <= @Date_sel AND ParentID = @ParentID_sel"
        Dim Strdel As String = "DELETE Parts_Costs WHERE Date <= @Date_del AND ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        oDataAdapter.SelectCommand.Parameters.AddWithValue("Date_sel", endDate)
        oDataAdapter.SelectCommand.Parameters.AddWithValue("ParentID_sel", ParentGuid)
        Dim oDataTable As New DataTable("Parts_Costs")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        delCmd.Parameters.AddWithValue("Date_del", endDate)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Costs Error (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Costs Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Deletes every Parts_Compare row of the given parent, following DelALL_Attachments.
    ''' </summary>
    Private Function DelALL_Compare(ByVal ParentGuid As System.Guid) As Boolean
        DelALL_Compare = False
        Dim StrConn As String = MainConnect()
        Dim Strsql As String = "SELECT ParentID FROM Parts_Compare WHERE ParentID = '" & ParentGuid.ToString & "'"
        Dim Strdel As String = "DELETE Parts_Compare WHERE ParentID = @ParentID_del"
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(Strsql, StrConn)
        Dim oDataTable As New DataTable("Parts_Compare")
        oDataAdapter.Fill(oDataTable)
        Dim oConnection As New SqlClient.SqlConnection(StrConn)
        oConnection.Open()
        Dim delCmd As New SqlClient.SqlCommand(Strdel, oConnection)
        delCmd.Parameters.AddWithValue("ParentID_del", ParentGuid)
        If oDataTable.Rows.Count < 1 Then
            oConnection.Close()
            Exit Function
        End If
        Dim objRow As DataRow = oDataTable.Rows(0)
        Try
            delCmd.ExecuteNonQuery()
            objRow.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Delete Parts Compare (accept)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oConnection.Close()
            Exit Function
        End Try
        Try
            oDataAdapter.Update(oDataTable)
        Catch eX As Exception
            MessageBox.Show(eX.Message, "Delete Parts Compare Error (update)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oConnection.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Clears rows that reference RecordID in Attachments, Parts_Assign (by PartID), Parts_Move,
    ''' Parts_Subs, Parts_Costs and Parts_Compare, each step on its own connections with no shared
    ''' transaction.
    ''' </summary>
    Public Sub DeletePartRecord(ByVal RecordID As System.Guid)
        ' The Boolean results are ignored. A DELETE failure shows a message and the next call
        ' still runs, but an exception from Fill or Open stops the sequence and leaves the later
        ' tables as they were.
        DelALL_Attachments(RecordID)
        DelALL_Groups(RecordID)
        DelALL_PartsMove(RecordID)
        DelALL_PartsSubs(RecordID)
        DelALL_PartsCosts(RecordID)
        DelALL_Compare(RecordID)
    End Sub

    ''' <summary>
    ''' Returns the image stored in the given column of the query's first row, or Nothing when there
    ''' is no row or the column is NULL.
    ''' </summary>
    Public Function GetDBImage(ByVal strSql As String, ByVal TableName As String, ByVal ColumnName As String, ByVal strConn As String) As Image
        ' strConn comes from the caller, so the image can be read from a database other than the
        ' one named in MainConnect.
        Dim oDataAdapter As New SqlClient.SqlDataAdapter(strSql, strConn)
        Dim oDataTable As New DataTable(TableName)
        oDataAdapter.Fill(oDataTable)
        ' OrElse keeps the column from being read when the table is empty, which would otherwise
        ' throw on Rows(0).
        If oDataTable.Rows.Count < 1 OrElse IsDBNull(oDataTable.Rows(0)(ColumnName)) Then Return Nothing
        ' The column must hold binary data for the Byte() cast to work. The MemoryStream is left
        ' open because an Image built by FromStream needs its stream for as long as the image is
        ' used.
        Return Image.FromStream(New IO.MemoryStream(CType(oDataTable.Rows(0)(ColumnName), Byte())))
    End Function

    ''' <summary>
    ''' Adds the ModSettings row of module 3000 with default captions for the user group and the
    ''' eight user fields.
    ''' </summary>
    Public Sub CreateSettings()
        ' The ten named placeholders must match the parameters added below one for one, including
        ' the eight built in the loop.
        Dim strSql As String = "INSERT INTO ModSettings (ModuleNo, UserGroup, User1, User2, User3, User4, User5, User6, User7, User8) VALUES (@ModuleNo, @UserGroup, @User1, @User2, @User3, @User4, @User5, @User6, @User7, @User8)"
        ' Using closes the connection even when the insert throws.
        Using oConnection As New SqlClient.SqlConnection(MainConnect())
            Dim oCommand As New SqlClient.SqlCommand(strSql, oConnection)
            oCommand.Parameters.AddWithValue("@ModuleNo", "3000")
            oCommand.Parameters.AddWithValue("@UserGroup", "User Fields")
            ' Builds the parameters @User1 to @User8 with default captions; for example, i = 3
            ' gives @User3 = "User Field 3".
            For i As Integer = 1 To 8
                oCommand.Parameters.AddWithValue("@User" & i, "User Field " & i)
            Next
            oConnection.Open()
            ' Nothing here checks for an existing row, and there is no Catch, so a repeated call
            ' sends the same insert again and any database error goes to the caller.
            oCommand.ExecuteNonQuery()
        End Using
    End Sub
End Module
