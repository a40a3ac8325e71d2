''' <summary>
''' Keeps SOLRAZOPin objects in a Visual Basic Collection, which numbers items from 1 and can also index
''' them by a unique text key. For Each over a Holes walks the pins in insertion order.
''' </summary>
Friend Class Holes
    Implements System.Collections.IEnumerable

    Private mCol As Collection

    ''' <summary>
    ''' Builds a new SOLRAZOPin from the arguments, stores it and returns it; with an empty sKey the pin
    ''' is added without a key. A key already in use makes Collection.Add fail, the handler reports
    ''' it, and the function returns Nothing with nothing added.
    ''' </summary>
    Public Function Add(ByRef PinNumber As String, ByRef GeometryName As String, ByRef Rotation As String, ByRef Side As String, ByRef PinName As String, ByRef AccessSurface As String, ByRef NetName As String, ByRef NetPotential As String, ByRef PinFunction As String, ByRef PinDirection As String, ByRef XLoc As String, ByRef YLoc As String, ByRef XSize As String, ByRef YSize As String, ByRef PadShape As String, ByRef Technology As String, ByRef DrillSize As String, ByRef Comment As String, ByRef RefDes As String, Optional ByRef sKey As String = "") As SOLRAZOPin

        Dim oPin As New SOLRAZOPin
        On Error GoTo EH

        oPin.RefDes = RefDes
        oPin.GeometryName = GeometryName
        oPin.XLoc = XLoc
        oPin.YLoc = YLoc
        oPin.Rotation = Rotation
        oPin.Side = Side
        oPin.Comment = Comment

        oPin.PinNumber = PinNumber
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

        If Len(sKey) = 0 Then
            mCol.Add(oPin)
        Else
            mCol.Add(oPin, sKey)
        End If

        Add = oPin
        ' Clears only the local reference; the collection and the returned value still point to
        ' the pin.
        oPin = Nothing
        Exit Function
EH:
        DisplayError("SOLRAZO IMPORT", "Holes Add")

    End Function

    ''' <summary>
    ''' The Integer argument means a positional lookup from 1 to Count, so a stored key cannot be
    ''' used here. An out-of-range index is reported and yields Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As SOLRAZOPin
        Get
            ' Used when referencing an element in the collection.
            ' vntIndexKey contains the Index into the collection.
            On Error GoTo EH
            Item = CType(mCol.Item(vntIndexKey), SOLRAZOPin)
            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "Holes Get Item")
        End Get
    End Property


    Public ReadOnly Property Count() As Integer
        Get
            ' Used when retrieving the total number of elements in the collection.
            On Error GoTo EH
            Count = mCol.Count
            Exit Property
EH:
            DisplayError("SOLRAZO IMPORT", "Holes Get Count")

        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        GetEnumerator = mCol.GetEnumerator

    End Function

    ''' <summary>
    ''' Removing by position renumbers later pins down by one, so a loop that removes items while
    ''' counting up skips the next item; removing from Count down to 1 avoids that.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Integer)
        ' Used when removing an element from the collection.
        ' vntIndexKey contains the Index into the collection.

        On Error GoTo EH
        mCol.Remove(vntIndexKey)
        Exit Sub
EH:
        DisplayError("SOLRAZO IMPORT", "Holes Remove")

    End Sub


    ''' <summary>
    ''' Add, Count, Item and enumeration all use mCol directly, so it must exist before any of them
    ''' runs.
    ''' </summary>
    Public Sub New()
        ' Creates the collection when this class is created.
        mCol = New Collection
    End Sub

End Class
