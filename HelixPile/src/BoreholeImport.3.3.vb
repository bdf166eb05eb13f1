#Region "Generic Helper Functions"
Partial Module BoreholeImport
    Public Class DictionaryHelpers
        ''' <summary>
        ''' Generic function to safely retrieve value from dictionary with null checking
        ''' </summary>
        ''' <typeparam name="TKey">Dictionary key type</typeparam>
        ''' <typeparam name="TValue">Dictionary value type</typeparam>
        ''' <param name="dictionary">Source dictionary</param>
        ''' <param name="key">Key to lookup</param>
        ''' <param name="defaultValue">Optional default value if key not found</param>
        ''' <returns>Value from dictionary or default value</returns>
        Public Shared Function GetValueOrDefault(Of TKey, TValue)(dictionary As Dictionary(Of TKey, TValue), key As TKey, Optional defaultValue As TValue = Nothing) As TValue
            If dictionary Is Nothing Then
                Throw New ArgumentNullException(NameOf(dictionary))
            End If

            Dim value As TValue = Nothing
            If dictionary.TryGetValue(key, value) Then
                Return value
            Else
                Return defaultValue
            End If
        End Function
    End Class
End Module
#End Region
