''' <summary>
''' The fiducials of one board type, as SOLRAZOPin records in a VB Collection, in the order added.
''' </summary>
Friend Class Fiducials

    Private mCol As Collection

    ''' <summary>
    ''' Every argument is ByRef but only read, so the caller's variables are never changed; the
    ''' fields are copied one by one into a new pin, which is then added to mCol.
    ''' </summary>
    Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin

        Dim oPin As New SOLRAZOPin
        On Error GoTo EH

        oPin.PinNumber = PinNumber
        oPin.GeometryName = GeometryName
        oPin.Rotation = Rotation
        oPin.Side = Side
        oPin.PinName = PinName
        oPin.AccessSurface = AccessSurface
        oPin.NetName = NetName
        oPin.NetPotential = NetPotential
        oPin.PinFunction = PinFunction
        oPin.PinDirection = PinDirection
        oPin.XLoc = XLoc
        oPin.YLoc = YLoc
        oPin.XSize = XSize
        oPin.YSize = YSize
        oPin.PadShape = PadShape
        oPin.Technology = Technology
        oPin.DrillSize = DrillSize
        oPin.Comment = Comment
        oPin.RefDes = RefDes

        ' An empty sKey adds the pin without a key, so it can be reached only by position; a key
        ' already in mCol raises an error, and control jumps to EH.
        If Len(sKey) = 0 Then
            mCol.Add(oPin)
        Else
            mCol.Add(oPin, sKey)
        End If

        Add = oPin
        oPin = Nothing
        Exit Function
EH:
        ' Add is never assigned on this path, so the caller gets Nothing and the pin does not end
        ' up in the collection.
        DisplayError("SOLRAZO IMPORT", "Fiducials Add")

    End Function

    Public Sub New()
        mCol = New Collection
    End Sub

End Class
