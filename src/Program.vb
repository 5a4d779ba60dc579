''' <summary>
''' The program's start. It stands in for the calls that the rest of the maintenance program makes:
''' the routine named on the command line runs with the arguments given, and a function's result
''' is written to standard output.
''' </summary>
Module Program
    ''' <summary>
    ''' The current part. The label routines print it.
    ''' </summary>
    Public PartGuid As Guid

    ''' <summary>
    ''' The program's folder.
    ''' </summary>
    Public Function AppPath() As String
        Return My.Application.Info.DirectoryPath
    End Function

    Public Sub Main(ByVal args() As String)
        Dim n As Integer = args.Length
        Dim PartID As Guid
        ' Arguments that were not given read as Nothing.
        ReDim Preserve args(7)

        Select Case args(0)
            Case "PrintInventoryItem" : PrintInventoryItem(New Guid(args(1)), n < 3 OrElse CBool(args(2)), n > 3 AndAlso CBool(args(3)))
            Case "InventoryReport" : If n > 2 Then InventoryReport(args(1), args(2)) Else InventoryReport(args(1))
            Case "WizardReport" : If n > 2 Then WizardReport(args(1), args(2)) Else WizardReport(args(1))
            Case "MovementReport" : If n > 2 Then MovementReport(args(1), args(2)) Else MovementReport(args(1))
            Case "CheckoutReport" : If n > 2 Then CheckoutReport(args(1), args(2)) Else CheckoutReport(args(1))
            Case "GroupsReport" : If n > 2 Then GroupsReport(args(1), args(2)) Else GroupsReport(args(1))
            Case "PrintLabel" : PrintLabel(CShort(args(1)), args(2), args(3) & "")
            Case "PrintLabels" : PartGuid = New Guid(args(1)) : PrintLabels()
            Case "PartsMovement" : Console.WriteLine(PartsMovement(New Guid(args(1)), args(2), CInt(args(3)), args(4) & "", args(5) & "", args(6) & ""))
            Case "DeleteAttachment" : Console.WriteLine(DeleteAttachment(New Guid(args(1))))
            Case "DeletePartGroup" : Console.WriteLine(DeletePartGroup(New Guid(args(1))))
            Case "DeletePartsMove" : Console.WriteLine(DeletePartsMove(New Guid(args(1))))
            Case "DeletePartsCost" : Console.WriteLine(DeletePartsCost(New Guid(args(1))))
            Case "DeletePartRecord" : DeletePartRecord(New Guid(args(1)))
            Case "DelRange_PartsMove" : Console.WriteLine(DelRange_PartsMove(New Guid(args(1)), args(2)))
            Case "DelRange_PartsCosts" : Console.WriteLine(DelRange_PartsCosts(New Guid(args(1)), args(2)))
            Case Else
                If n = 1 AndAlso Guid.TryParse(args(0), PartID) Then
                    Dim transfer As New frmTransfer
                    transfer.LoadandConnect(PartID)
                    transfer.ShowDialog()
                Else
                    Console.WriteLine("Usage: LanbeRex <PartID> | PrintInventoryItem <PartID> [showPreview] [qwkPrint] | InventoryReport|WizardReport|MovementReport|CheckoutReport|GroupsReport ""<SQL>"" [""<Title>""] | PrintLabel <LabelType> <LabelNo> [""<LabelText>""] | PrintLabels <PartID> | PartsMovement <PartID> <ActType> <Qty> [UserName] [Account] [DocID] | DeleteAttachment|DeletePartGroup|DeletePartsMove|DeletePartsCost|DeletePartRecord <ID> | DelRange_PartsMove|DelRange_PartsCosts <PartID> <EndDate>")
                End If
        End Select
    End Sub
End Module
