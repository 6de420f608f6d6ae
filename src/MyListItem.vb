' Holds an immutable display text and a separate string value, both fixed by the constructor.
Option Strict On
Option Explicit On

Public Class MyListItem
    Private ReadOnly mText As String
    Private ReadOnly mValue As String

    Public Sub New(ByVal pText As String, ByVal pValue As String)
        mText = pText
        mValue = pValue
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property Value As String
        Get
            Return mValue
        End Get
    End Property

    ''' <summary>
    ''' Only the text is returned, so items differing just in value print the same.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mText
    End Function

End Class
