''' <summary>
''' Holds a named play as a run of stages, each with an action, a target and a row of locations
''' indexed by slot 0 to 5 and stage 0 to 10. TotalStages is stored separately, and the accessors do
''' not use it to limit the stage index.
''' </summary>
Public Class clsPlay
    Public PlayID As Integer
    Private PlayName As String
    Public TotalStages As Integer
    Private Location(5, 10) As Integer
    Private Action(10) As Integer
    Private Target(10) As Integer

    Public Function GetPlayName() As String
        GetPlayName = Trim(PlayName)
    End Function
    Public Sub SetPlayName(ByVal sPlayName As String)
        PlayName = sPlayName
    End Sub
    Public Function GetTarget(ByVal iIndex As Integer) As Integer
        GetTarget = Target(iIndex)
    End Function
    Public Sub SetTarget(ByVal iTarget As Integer, ByVal iIndex As Integer)
        Target(iIndex) = iTarget
    End Sub
    Public Function GetAction(ByVal iIndex As Integer) As Integer
        GetAction = Action(iIndex)
    End Function
    Public Sub SetAction(ByVal iAction As Integer, ByVal iIndex As Integer)
        Action(iIndex) = iAction
    End Sub
    Public Function GetLocation(ByVal iIndex As Integer, ByVal iStage As Integer) As Integer
        GetLocation = Location(iIndex, iStage)
    End Function
    ''' <summary>
    ''' Arguments run value, slot, stage, while the array is indexed slot first and stage second,
    ''' matching GetLocation.
    ''' </summary>
    Public Sub SetLocation(ByVal iPosition As Integer, ByVal iIndex As Integer, ByVal iStage As Integer)
        Location(iIndex, iStage) = iPosition
    End Sub
End Class
