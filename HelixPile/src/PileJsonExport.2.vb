' Produces a JSON-friendly copy of an arbitrary object graph and, separately, reports values in it
' that JSON cannot represent. ValidateAndCleanDataForJSON enters CleanDataRecursive, which
' dispatches by runtime type. Numbers go to CleanNumericValue, and String, Date and Boolean pass
' through. Dictionary(Of String, Object), List(Of T) and arrays are rebuilt item by item, and
' anything else is flattened by CleanComplexObject into a property-name dictionary that is itself
' cleaned recursively. ScanForProblematicValues walks the same shapes with ScanRecursive but only
' writes findings to the console and changes nothing. Both walks build a dotted path with
' bracketed indexes so each message names where a value sits.
Imports System.Reflection

Partial Module PileJsonExport

    Public Class JsonDataSanitizer

        ''' <summary>
        ''' Returns a rebuilt structure rather than editing data in place; the verbose flag is
        ''' passed all the way down, so every log line below is suppressed when it is False.
        ''' </summary>
        Public Shared Function ValidateAndCleanDataForJSON(data As Object, Optional verbose As Boolean = True) As Object
            If verbose Then Console.WriteLine("Starting JSON data validation...")
            ' Starts at the root with an empty path, so top-level keys and properties appear
            ' without a leading dot.
            Dim cleaned As Object = CleanDataRecursive(data, "", verbose)
            If verbose Then Console.WriteLine("JSON data validation completed")
            Return cleaned
        End Function

        Private Shared Function CleanDataRecursive(value As Object, path As String, verbose As Boolean) As Object
            ' Nothing stays Nothing at any depth, so nulls inside dictionaries, lists or
            ' properties are kept as null entries.
            If value Is Nothing Then Return Nothing
            Dim valueType As Type = value.GetType()

            ' Handle special types that might cause serialization issues
            If IsNumericType(valueType) Then
                ' Numeric checks come first so that numbers never reach the property reflection in
                ' CleanComplexObject.
                Return CleanNumericValue(value, path, verbose)
            ElseIf valueType Is GetType(String) Then
                ' Strings, dates and booleans are returned unchanged, with no further walking.
                Return value
            ElseIf valueType Is GetType(Date) OrElse valueType Is GetType(Date?) Then
                Return value
            ElseIf valueType Is GetType(Boolean) OrElse valueType Is GetType(Boolean?) Then
                Return value
            End If

            '===Handle collections/arrays:
            If valueType.IsGenericType AndAlso valueType.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) Then

                '==Dictionary
                Dim sourceDictionary = TryCast(value, Dictionary(Of String, Object))
                ' TryCast succeeds only for Dictionary(Of String, Object); a dictionary with other
                ' type arguments skips this block and falls through to CleanComplexObject at the
                ' end.
                If sourceDictionary IsNot Nothing Then
                    Dim cleanedDictionary As New Dictionary(Of String, Object)
                    For Each kvp In sourceDictionary
                        ' Key paths join with a dot, e.g. key "b" under path "a" gives "a.b",
                        ' while key "a" at the root gives just "a".
                        Dim itemPath As String = If(String.IsNullOrEmpty(path), kvp.Key, path & "." & kvp.Key)
                        ' Keys are copied as they are; only the values are cleaned.
                        cleanedDictionary(kvp.Key) = CleanDataRecursive(kvp.Value, itemPath, verbose)
                    Next
                    Return cleanedDictionary
                End If
            ElseIf valueType.IsGenericType AndAlso valueType.GetGenericTypeDefinition() Is GetType(List(Of)) Then
                '==List
                Dim sourceList = TryCast(value, IList)
                ' Every List(Of T) implements IList, so each list reaching here is rebuilt, its
                ' elements held as Object whatever T was.
                If sourceList IsNot Nothing Then
                    Dim cleanedList As New List(Of Object)
                    For i As Integer = 0 To sourceList.Count - 1
                        ' Index paths append brackets with no dot, e.g. item 2 under "a.items"
                        ' becomes "a.items[2]", and the first item at the root becomes "[0]".
                        Dim itemPath As String = path & "[" & i.ToString() & "]"
                        cleanedList.Add(CleanDataRecursive(sourceList(i), itemPath, verbose))
                    Next
                    Return cleanedList
                End If
            ElseIf valueType.IsArray Then
                '==Array:
                Dim sourceArray As Array = TryCast(value, Array)
                ' Arrays come back as List(Of Object) rather than arrays, so the cleaned result no
                ' longer has the original array type.
                If sourceArray IsNot Nothing Then
                    Dim cleanedItems As New List(Of Object)
                    For i As Integer = 0 To sourceArray.Length - 1
                        Dim itemPath As String = path & "[" & i.ToString() & "]"
                        ' Elements are read in index order through GetValue, which boxes
                        ' value-type elements before they are cleaned.
                        cleanedItems.Add(CleanDataRecursive(sourceArray.GetValue(i), itemPath, verbose))
                    Next
                    Return cleanedItems
                End If
            End If

            '==Handle complex objects:
            Return CleanComplexObject(value, path, verbose)
        End Function

        ''' <summary>
        ''' Only Double and Single are changed; Decimal and the integer types match neither branch
        ''' and reach the final Return value unchanged.
        ''' </summary>
        Private Shared Function CleanNumericValue(value As Object, path As String, verbose As Boolean) As Object
            Try
                ' Check for problematic values
                If TypeOf value Is Double Then
                    Dim number As Double = CDbl(value)
                    If Double.IsPositiveInfinity(number) Then
                        If verbose Then Console.WriteLine($"Replacing +Infinity with Maximum value at {path}")
                        ' Positive infinity is swapped for a Double read from BinaryResources by
                        ' index; negative infinity uses a different index below.
                        Return BinaryResources.GetDouble(202)
                    ElseIf Double.IsNegativeInfinity(number) Then
                        If verbose Then Console.WriteLine($"Replacing -Infinity with MinValue at {path}")
                        Return BinaryResources.GetDouble(683)
                    ElseIf Double.IsNaN(number) Then
                        If verbose Then Console.WriteLine($"Replacing NaN with null at {path}")
                        ' NaN becomes Nothing, which the recursive callers store as a null entry
                        ' in place of the number.
                        Return Nothing
                    Else
                        Return number
                    End If
                ElseIf TypeOf value Is Single Then
                    Dim singleValue As Single = CSng(value)
                    If Single.IsPositiveInfinity(singleValue) Then
                        If verbose Then Console.WriteLine($"Replacing +Infinity with Maximum value at {path}")
                        ' The Single branch mirrors the Double one but reads its replacements with
                        ' GetFloat, so the result stays a Single.
                        Return BinaryResources.GetFloat(89)
                    ElseIf Single.IsNegativeInfinity(singleValue) Then
                        If verbose Then Console.WriteLine($"Replacing -Infinity with MinValue at {path}")
                        Return BinaryResources.GetFloat(90)
                    ElseIf Single.IsNaN(singleValue) Then
                        If verbose Then Console.WriteLine($"Replacing NaN with null at {path}")
                        Return Nothing
                    Else
                        Return singleValue
                    End If
                End If
            Catch ex As Exception
                ' After any exception the original value is returned by the statement following
                ' the Try block.
                If verbose Then Console.WriteLine($"Error cleaning numeric value at {path}: {ex.Message}")
            End Try

            Return value
        End Function

        ''' <summary>
        ''' Flattens an object into a Dictionary(Of String, Object) keyed by property name, so the
        ''' caller receives a plain dictionary rather than the original type.
        ''' </summary>
        Private Shared Function CleanComplexObject(value As Object, path As String, verbose As Boolean) As Object
            Try
                Dim valueType As Type = value.GetType()
                Dim cleanedProperties As New Dictionary(Of String, Object)

                ' Get all public properties
                Dim properties = valueType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                ' Includes inherited public instance properties; static and non-public members are
                ' never read.
                For Each prop In properties
                    Try
                        If prop.CanRead Then
                            ' Getters run here, so any side effect or exception of a property
                            ' happens during cleaning.
                            Dim propertyValue = prop.GetValue(value)
                            Dim propertyPath = If(String.IsNullOrEmpty(path), prop.Name, path & "." & prop.Name)
                            cleanedProperties(prop.Name) = CleanDataRecursive(propertyValue, propertyPath, verbose)
                        End If
                    Catch ex As Exception
                        If verbose Then Console.WriteLine($"Error processing property {prop.Name} at {path}: {ex.Message}")
                        ' A failing property still appears in the result, as a null entry under
                        ' its name, so the key set matches the readable properties.
                        cleanedProperties(prop.Name) = Nothing
                    End Try
                Next

                Return cleanedProperties
            Catch ex As Exception
                If verbose Then Console.WriteLine($"Error processing complex object at {path}: {ex.Message}")
                ' If reading the type or its property list fails, the whole object is replaced by
                ' Nothing.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Matches exact types only; a type not listed, such as Char, goes through the
        ''' complex-object path instead.
        ''' </summary>
        Private Shared Function IsNumericType(valueType As Type) As Boolean
            Return valueType Is GetType(Double) OrElse
                   valueType Is GetType(Double?) OrElse
                   valueType Is GetType(Single) OrElse
                   valueType Is GetType(Single?) OrElse
                   valueType Is GetType(Decimal) OrElse
                   valueType Is GetType(Decimal?) OrElse
                   valueType Is GetType(Integer) OrElse
                   valueType Is GetType(Integer?) OrElse
                   valueType Is GetType(Long) OrElse
                   valueType Is GetType(Long?) OrElse
                   valueType Is GetType(Short) OrElse
                   valueType Is GetType(Short?) OrElse
                   valueType Is GetType(Byte) OrElse
                   valueType Is GetType(Byte?) OrElse
                   valueType Is GetType(UInteger) OrElse
                   valueType Is GetType(UInteger?) OrElse
                   valueType Is GetType(ULong) OrElse
                   valueType Is GetType(ULong?) OrElse
                   valueType Is GetType(UShort) OrElse
                   valueType Is GetType(UShort?) OrElse
                   valueType Is GetType(SByte) OrElse
                   valueType Is GetType(SByte?)
        End Function

        ''' <summary>
        ''' Reports only Double and Single infinities and NaNs to the console; it returns nothing
        ''' and leaves value untouched, and the optional path prefixes every reported location.
        ''' </summary>
        Public Shared Sub ScanForProblematicValues(value As Object, Optional path As String = "")
            Console.WriteLine("Scanning for problematic values in object...")
            ScanRecursive(value, path)
            Console.WriteLine("Scan completed")
        End Sub

        Private Shared Sub ScanRecursive(value As Object, path As String)
            If value Is Nothing Then Return
            Dim valueType As Type = value.GetType()

            ' Check numeric types
            If IsNumericType(valueType) Then
                ' Other numeric types are never reported and simply end the walk at this node
                ' through the Return below.
                If TypeOf value Is Double Then
                    Dim number As Double = CDbl(value)
                    If Double.IsInfinity(number) OrElse Double.IsNaN(number) Then
                        Console.WriteLine($"Found problematic value {number} at {path}")
                    End If
                ElseIf TypeOf value Is Single Then
                    Dim singleValue As Single = CSng(value)
                    If Single.IsInfinity(singleValue) OrElse Single.IsNaN(singleValue) Then
                        Console.WriteLine($"Found problematic value {singleValue} at {path}")
                    End If
                End If
                Return
            End If

            '===Dictionary:
            If valueType.IsGenericType AndAlso valueType.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) Then
                ' Unlike CleanDataRecursive, a dictionary that is not Dictionary(Of String,
                ' Object) is skipped entirely by the Return below instead of being scanned as an
                ' object.
                Dim sourceDictionary = TryCast(value, Dictionary(Of String, Object))
                If sourceDictionary IsNot Nothing Then
                    For Each kvp In sourceDictionary
                        Dim itemPath As String = If(String.IsNullOrEmpty(path), kvp.Key, path & "." & kvp.Key)
                        ScanRecursive(kvp.Value, itemPath)
                    Next
                End If
                Return
            End If

            '===List:
            If valueType.IsGenericType AndAlso valueType.GetGenericTypeDefinition() Is GetType(List(Of)) Then
                Dim sourceList = TryCast(value, IList)
                If sourceList IsNot Nothing Then
                    For i As Integer = 0 To sourceList.Count - 1
                        Dim itemPath As String = path & "[" & i.ToString() & "]"
                        ScanRecursive(sourceList(i), itemPath)
                    Next
                End If
                Return
            End If

            '===Array:
            If valueType.IsArray Then
                Dim sourceArray As Array = TryCast(value, Array)
                If sourceArray IsNot Nothing Then
                    For i As Integer = 0 To sourceArray.Length - 1
                        Dim itemPath As String = path & "[" & i.ToString() & "]"
                        ScanRecursive(sourceArray.GetValue(i), itemPath)
                    Next
                End If
                Return
            End If

            '===Complex object - scan properties
            Try
                ' Strings, dates and booleans have no early exit here, so they are scanned through
                ' their public properties like any other object; an error from GetProperties
                ' itself is dropped silently by the outer Catch.
                Dim properties = valueType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                For Each prop In properties
                    Try
                        If prop.CanRead Then
                            Dim propertyValue = prop.GetValue(value)
                            Dim propertyPath = If(String.IsNullOrEmpty(path), prop.Name, path & "." & prop.Name)
                            ScanRecursive(propertyValue, propertyPath)
                        End If
                    Catch ex As Exception
                        ' A failing getter is reported and the loop moves on to the next property.
                        Console.WriteLine($"Error getting property {prop.Name} at {path}: {ex.Message}")
                    End Try
                Next
            Catch
            End Try
        End Sub

    End Class

End Module
