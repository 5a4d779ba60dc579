' Stands in for the maker's sstBarCodes library: the label options dialog that modLabels.PrintLabels
' opens. Only what src/ uses: clsBarcodes.ShowLabels and the choices it leaves in LabelType,
' labelAllSame, labelFirst, labelAll and labelClearSelected.
Imports System.Drawing
Imports System.Windows.Forms

Namespace sstBarCodes
    ''' <summary>
    ''' ShowLabels builds a modal options form whose controls start from the public fields
    ''' (labelFirst clamped to 1 to 30, any LabelType other than "30per" shown as 10 a sheet), and
    ''' it writes the choices back into those fields only when OK is pressed; Cancel or closing the
    ''' window leaves them unchanged and returns MsgBoxResult.Cancel, so the fields carry choices
    ''' from one call to the next.
    ''' </summary>
    Public Class clsBarcodes
        Public LabelType As String = "10per"      ' "10per" or "30per" labels a sheet
        Public labelAllSame As Boolean            ' like labels for the current part, else one per selected part
        Public labelFirst As Short = 1            ' first label position, 1 to 30
        Public labelAll As Boolean                ' fill the sheet from the first position
        Public labelClearSelected As Boolean      ' clear the printed parts' Selected flags

        ' Shows the options, starting from the current choices; MsgBoxResult.Ok keeps the new ones.
        Public Function ShowLabels(defImage As Image) As MsgBoxResult
            Using frm As New Form
                frm.Text = "Print Labels"
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.MaximizeBox = False
                frm.MinimizeBox = False
                frm.ShowInTaskbar = False
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Size(430, 215)
                Dim rad10per As RadioButton = AddControl(frm, New RadioButton, "rad10per", "10 labels a sheet", 12, 12, 140)
                Dim rad30per As RadioButton = AddControl(frm, New RadioButton, "rad30per", "30 labels a sheet", 160, 12, 130)
                Dim chkAllSame As CheckBox = AddControl(frm, New CheckBox, "chkAllSame", "Like labels for the current part", 12, 45, 290)
                Dim lblFirst As Label = AddControl(frm, New Label, "lblFirst", "First label position:", 12, 80, 130)
                Dim nudFirst As NumericUpDown = AddControl(frm, New NumericUpDown, "nudFirst", "", 145, 77, 60)
                Dim chkFillSheet As CheckBox = AddControl(frm, New CheckBox, "chkFillSheet", "Fill the sheet from the first position", 12, 110, 290)
                Dim chkClearSelected As CheckBox = AddControl(frm, New CheckBox, "chkClearSelected", "Clear the Selected flag of printed parts", 12, 140, 290)
                Dim picImage As PictureBox = AddControl(frm, New PictureBox, "picImage", "", 310, 12, 108, 150)
                Dim btnOK As Button = AddControl(frm, New Button, "btnOK", "OK", 262, 180, 75)
                Dim btnCancel As Button = AddControl(frm, New Button, "btnCancel", "Cancel", 343, 180, 75)

                rad30per.Checked = (LabelType = "30per")
                rad10per.Checked = Not rad30per.Checked
                chkAllSame.Checked = labelAllSame
                nudFirst.Minimum = 1
                nudFirst.Maximum = 30
                nudFirst.Value = Math.Min(Math.Max(labelFirst, 1S), 30S)
                chkFillSheet.Checked = labelAll
                chkClearSelected.Checked = labelClearSelected
                picImage.BorderStyle = BorderStyle.FixedSingle
                picImage.SizeMode = PictureBoxSizeMode.Zoom
                picImage.Image = defImage
                btnOK.DialogResult = DialogResult.OK
                btnCancel.DialogResult = DialogResult.Cancel
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel

                If frm.ShowDialog() <> DialogResult.OK Then Return MsgBoxResult.Cancel
                LabelType = If(rad30per.Checked, "30per", "10per")
                labelAllSame = chkAllSame.Checked
                labelFirst = CShort(nudFirst.Value)
                labelAll = chkFillSheet.Checked
                labelClearSelected = chkClearSelected.Checked
                Return MsgBoxResult.Ok
            End Using
        End Function

        Private Function AddControl(Of T As Control)(frm As Form, ctl As T, name As String, caption As String,
                                                     left As Integer, top As Integer, width As Integer,
                                                     Optional height As Integer = 23) As T
            ctl.Name = name
            ctl.Text = caption
            ctl.SetBounds(left, top, width, height)
            frm.Controls.Add(ctl)
            Return ctl
        End Function
    End Class
End Namespace
