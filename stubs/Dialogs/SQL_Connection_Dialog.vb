' Stands in for the maker's SQL_Connection_Dialog library: the SQL Server connection dialog that
' frmTransfer.btnConnection_Click opens. Only what src/ uses: New, Title, ShowDialog() and ConnectionString.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms

Namespace SQL_Connection_Dialog
    Public Class SQL_Connection_Dialog
        Inherits Form

        Friend txtServer As New TextBox
        Friend txtDatabase As New TextBox
        Friend txtUser As New TextBox
        Friend txtPassword As New TextBox
        Friend btnOK As New Button
        Friend btnCancel As New Button

        Public Sub New()
            Text = "SQL Server Connection"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(340, 165)
            AddField(0, "Server:", txtServer, "txtServer")
            AddField(1, "Database:", txtDatabase, "txtDatabase")
            AddField(2, "User name:", txtUser, "txtUser")
            AddField(3, "Password:", txtPassword, "txtPassword")
            txtPassword.PasswordChar = "*"c
            AddButton(btnOK, "btnOK", "OK", 170, DialogResult.OK)
            AddButton(btnCancel, "btnCancel", "Cancel", 255, DialogResult.Cancel)
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub AddField(row As Integer, caption As String, box As TextBox, name As String)
            Dim lbl As New Label
            lbl.Text = caption
            lbl.SetBounds(12, 15 + row * 30, 80, 20)
            box.Name = name
            box.SetBounds(95, 12 + row * 30, 230, 20)
            Controls.Add(lbl)
            Controls.Add(box)
        End Sub

        Private Sub AddButton(btn As Button, name As String, caption As String, left As Integer, result As DialogResult)
            btn.Name = name
            btn.Text = caption
            btn.DialogResult = result
            btn.SetBounds(left, 130, 75, 25)
            Controls.Add(btn)
        End Sub

        ' The dialog's caption.
        Public Property Title As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        ' Built from the fields; blank fields are left out.
        Public ReadOnly Property ConnectionString As String
            Get
                Dim csb As New SqlConnectionStringBuilder
                If txtServer.Text.Trim <> "" Then csb.DataSource = txtServer.Text.Trim
                If txtDatabase.Text.Trim <> "" Then csb.InitialCatalog = txtDatabase.Text.Trim
                If txtUser.Text.Trim <> "" Then csb.UserID = txtUser.Text.Trim
                If txtPassword.Text <> "" Then csb.Password = txtPassword.Text
                Return csb.ConnectionString
            End Get
        End Property
    End Class
End Namespace
