Namespace ObbeNia
''' <summary>
''' Τα settings του συγκεκριμένου project
''' </summary>
<Serializable()>
Public Class DeepXdxfSettings

    Property versionString As String

    Property versionNumber As Integer

    ''' <summary>
    ''' 1ο view
    ''' </summary>
    ''' <returns></returns>
    Public Property view1settings As classProjectSettings
    Public Property view2settings As classProjectSettings
    Public Property view3settings As classProjectSettings
    Public Property view4settings As classProjectSettings

    ''' <summary>
    ''' Στρώματα του 1ου view
    ''' </summary>
    ''' <returns></returns>
    Public Property view1layers As List(Of sLayerClass)

    ''' <summary>
    ''' Στρώματα του 2ου view
    ''' </summary>
    ''' <returns></returns>
    Public Property view2layers As List(Of sLayerClass)

    ''' <summary>
    ''' Στρώματα του 3ου view
    ''' </summary>
    ''' <returns></returns>
    Public Property view3layers As List(Of sLayerClass)

    ''' <summary>
    ''' Στρώματα του 4ου view
    ''' </summary>
    ''' <returns></returns>
    Public Property view4layers As List(Of sLayerClass)

End Class
End Namespace
