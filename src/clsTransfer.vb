''' <summary>
''' Stores one player's transfer data: PlayerID, TransferFrom and index-addressed arrays of top-ten
''' entries, points spent and scholarship offers. clsTransferList keeps these records under
''' CStr(PlayerID).
''' </summary>
Public Class clsTransfer
    Public PlayerID As Integer
    Public TransferFrom As Integer
    ''' <summary>
    ''' TopTen covers indices 0 to 10 and the other two arrays cover 0 to 363. The setters take the
    ''' value before the index.
    ''' </summary>
    Private TopTen(10) As Integer
    Private PointsSpent(363) As Integer
    Private ScholarshipOffer(363) As Boolean

    Public Function GetTopTen(iIndex As Integer) As Integer
        GetTopTen = TopTen(iIndex)
    End Function
    Public Sub SetTopTen(iTopTen As Integer, iIndex As Integer)
        TopTen(iIndex) = iTopTen
    End Sub
    Public Function GetPointsSpent(iIndex As Integer) As Integer
        GetPointsSpent = PointsSpent(iIndex)
    End Function
    Public Sub SetPointsSpent(iPointsSpent As Integer, iIndex As Integer)
        PointsSpent(iIndex) = iPointsSpent
    End Sub
    Public Function GetScholarshipOffer(iIndex As Integer) As Boolean
        GetScholarshipOffer = ScholarshipOffer(iIndex)
    End Function
    Public Sub SetScholarshipOffer(bScholarshipOffer As Boolean, iIndex As Integer)
        ScholarshipOffer(iIndex) = bScholarshipOffer
    End Sub
End Class
Public Class clsTransferList
    Private mcolTransfers As Collection

    Public Sub New()
        mcolTransfers = New Collection
    End Sub
    Default Public ReadOnly Property Item(Index As Object) As clsTransfer
        Get
        ' Returns Nothing on any failed lookup. A string Index is a PlayerID key, and a number is
        ' a 1-based position.
        On Error GoTo L0
        Item = mcolTransfers.Item(Index)
        Exit Property
L0:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(oTransfer As clsTransfer)
        ' Adding a second record with the same PlayerID raises an error, because Collection keys
        ' must be unique.
        mcolTransfers.Add(oTransfer, CStr(oTransfer.PlayerID))
    End Sub
    Public Function Count() As Integer
        Count = mcolTransfers.Count
    End Function
    Public Sub Delete(Index As Object)
        mcolTransfers.Remove(Index)
    End Sub
End Class
