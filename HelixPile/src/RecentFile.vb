''' <summary>
''' Splits a full path at its last backslash into a folder and a file name, so "C:\a\b.hp" gives
''' FilePath "C:\a" and FileName "b.hp". ToString shows only the name. GetFullPath rejoins the two
''' parts. Equals treats two RecentFile objects as equal when the rejoined paths match as
''' case-sensitive strings. A path without any backslash makes the constructor's Substring throw.
''' </summary>
Public Class RecentFile
    Dim _filePath As String
    Dim _fileName As String

    Public Sub New(ByVal fileFullPath As String)
        Me._filePath = fileFullPath.Substring(0, fileFullPath.LastIndexOf("\"))
        Me._fileName = fileFullPath.Substring(fileFullPath.LastIndexOf("\") + 1)
    End Sub

    Public ReadOnly Property FilePath() As String
        Get
            Return Me._filePath
        End Get
    End Property
    Public ReadOnly Property FileName() As String
        Get
            Return Me._fileName
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me._fileName
    End Function
    Public Function GetFullPath() As String
        Return Me._filePath + "\" + Me._fileName
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is RecentFile AndAlso DirectCast(obj, RecentFile).GetFullPath = Me.GetFullPath Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
