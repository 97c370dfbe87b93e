''' <summary>
''' Value is typed Object, so callers must cast it back. Neither part can change after construction.
''' </summary>
Public Class ValueDescriptionPair

    'ValueDescriptionPair allows the use of more user understandable
    'codes thn enum objects do

    'Value property returns the value part of this ValueDescriptionPair
    Private m_Value As Object
    Public ReadOnly Property Value As Object
        Get
            Return m_Value
        End Get
    End Property

    'Description returns the Description part of this ValueDescriptionPair
    Private m_Description As String
    Public ReadOnly Property Description As String
        Get
            Return m_Description
        End Get
    End Property

    'Creates a new ValueDescriptionPair based on the parameters
    Public Sub New(ByVal NewValue As Object, ByVal NewDescription As String)
        m_Value = NewValue
        m_Description = NewDescription
    End Sub

    'Makes combo box display the description
    Public Overloads Overrides Function ToString() As String
        Return m_Description
    End Function

End Class
