Imports System.IO
Imports System.Text.RegularExpressions

Public Class JSONCleanupUtility

    ''' <summary>
    ''' Cleanup a single JSON file
    ''' </summary>
    Public Shared Function CleanupJSONFile(inputFilePath As String, outputFilePath As String) As Boolean
        Try
            Console.WriteLine($"שוטף את הקובץ: {Path.GetFileName(inputFilePath)}")

            Dim content As String = File.ReadAllText(inputFilePath)

            ' ניקוי פגמים בפורמט JSON
            Dim cleanedContent As String = CleanupJSONContent(content)

            ' שמירת הקובץ המתוקן
            File.WriteAllText(outputFilePath, cleanedContent)
            Console.WriteLine($"שמר קובץ מתוקן: {Path.GetFileName(outputFilePath)}")
            Return True

        Catch ex As Exception
            Console.WriteLine($"שגיאה בעיבוד קובץ {Path.GetFileName(inputFilePath)}: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cleanup JSON content to fix common format issues
    ''' </summary>
    Public Shared Function CleanupJSONContent(jsonContent As String) As String
        Dim cleaned As String = jsonContent

        ' 1. העלמת פסיקים מיותרים לפני סוגרים
        cleaned = FixTrailingCommas(cleaned)

        ' 2. תיקון סוגריים חסרים
        cleaned = FixMissingBraces(cleaned)

        ' 3. תיקון בעיות במבנה
        cleaned = FixStructuralIssues(cleaned)

        ' 4. נרמול שורות חדשות
        cleaned = NormalizeWhitespace(cleaned)

        Return cleaned
    End Function

    ''' <summary>
    ''' Fix trailing commas
    ''' </summary>
    Private Shared Function FixTrailingCommas(content As String) As String
        ' העלמת פסיקים לפני סוגר סוגריים מרובעים
        Dim pattern1 As String = ",\s*\]"
        content = Regex.Replace(content, pattern1, "]")

        ' העלמת פסיקים לפני סוגר סוגריים מסולסלים
        Dim pattern2 As String = ",\s*\}"
        content = Regex.Replace(content, pattern2, "}")

        Return content
    End Function

    ''' <summary>
    ''' Fix missing braces
    ''' </summary>
    Private Shared Function FixMissingBraces(content As String) As String
        ' הוספת פסיק בין אובייקטים צמודים
        Dim pattern As String = "}\s*{"
        content = Regex.Replace(content, pattern, "}," & vbCrLf & "{")

        ' הגנה על מספרים לא עגולים עם פסיקים
        Dim decimalPatterns As String() = {"(\d),(\d)", "(\d)\.(\d)"}
        For Each pattern In decimalPatterns
            content = Regex.Replace(content, pattern, Function(m) m.Value.Replace(",", "."))
        Next

        Return content
    End Function

    ''' <summary>
    ''' Fix structural issues
    ''' </summary>
    Private Shared Function FixStructuralIssues(content As String) As String
        ' טיפול בהתאמת סוגריים
        Dim lines As String() = content.Split({Environment.NewLine, vbLf, vbCr}, StringSplitOptions.None)
        Dim fixedLines As New List(Of String)

        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i).Trim()

            If String.IsNullOrWhiteSpace(line) Then
                fixedLines.Add(line)
                Continue For
            End If

            ' תיקון סוגריים פותחים חסרים
            If ShouldHaveOpeningBrace(line, i, lines) Then
                If Not (line.TrimStart().StartsWith("{")) Then
                    Dim indentation As String = GetIndentation(lines(i))
                    fixedLines.Add(indentation & "{")
                    fixedLines.Add(lines(i))
                Else
                    fixedLines.Add(lines(i))
                End If
            Else
                fixedLines.Add(lines(i))
            End If

            ' תיקון סוגריים סוגרים חסרים
            If NeedsClosingBrace(line, i, lines) Then
                Dim indentation As String = GetIndentation(lines(i))
                fixedLines.Add(indentation & "}")
            End If
        Next

        Return String.Join(Environment.NewLine, fixedLines)
    End Function

    ''' <summary>
    ''' Check if a line should have an opening brace
    ''' </summary>
    Private Shared Function ShouldHaveOpeningBrace(line As String, lineIndex As Integer, allLines As String()) As Boolean
        ' Only check if the line contains "Stations": [
        If line.Contains("""Stations"": [") AndAlso line.StartsWith("""BoreholesData""") Then
            ' Check if we need to add opening brace before the array
            Dim arrayContext As String = GetArrayContext(lineIndex, allLines)
            If arrayContext = "Stations" OrElse arrayContext = "BoreholesData" OrElse arrayContext = "ElevationData" Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check if a line needs a closing brace
    ''' </summary>
    Private Shared Function NeedsClosingBrace(line As String, lineIndex As Integer, allLines As String()) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Get array context
    ''' </summary>
    Private Shared Function GetArrayContext(lineIndex As Integer, allLines As String()) As String
        ' חיפוש תחילת המערך
        For i As Integer = lineIndex - 1 To 0 Step -1
            Dim line As String = allLines(i).Trim()
            If line.Contains("""Stations"": [") AndAlso line.Contains(":") Then
                Return "Stations"
            ElseIf line.Contains("""BoreholesData"": [") AndAlso line.Contains(":") Then
                Return "BoreholesData"
            ElseIf line.Contains("""ElevationData"": [") AndAlso line.Contains(":") Then
                Return "ElevationData"
            ElseIf line.Contains("""BoreholesData""") Then
                Exit For
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Get current indentation
    ''' </summary>
    Private Shared Function GetIndentation(line As String) As String
        Dim indentation As String = ""
        For Each c As Char In line
            If c = " "c OrElse c = vbTab Then
                indentation &= c
            Else
                Exit For
            End If
        Next
        Return indentation
    End Function

    ''' <summary>
    ''' Normalize whitespace
    ''' </summary>
    Private Shared Function NormalizeWhitespace(content As String) As String
        Dim lines As String() = content.Split({Environment.NewLine, vbLf, vbCr}, StringSplitOptions.None)
        Dim cleanedLines As New List(Of String)

        For Each line As String In lines
            ' הסרת רווחים בסוף השורה
            Dim cleanedLine As String = line.TrimEnd()
            cleanedLines.Add(cleanedLine)
        Next

        ' חיבור השורות עם התווים הנכונים
        Return String.Join(Environment.NewLine, cleanedLines)
    End Function

    ''' <summary>
    ''' Process a directory of JSON files
    ''' </summary>
    Public Shared Sub CleanupJSONDirectory(inputDirectory As String, outputDirectory As String)
        Try
            ' ודא שתיקיית הפלט קיימת
            If Not Directory.Exists(outputDirectory) Then
                Directory.CreateDirectory(outputDirectory)
            End If

            ' קבל את כל קובצי JSON
            Dim jsonFiles As String() = Directory.GetFiles(inputDirectory, "*.json")

            Console.WriteLine($"נמצאו {jsonFiles.Length} קובצי JSON")

            Dim successfulFiles As Integer = 0
            Dim failedFiles As Integer = 0

            For Each jsonFile As String In jsonFiles
                Dim outputFileName As String = Path.GetFileName(jsonFile)
                Dim outputFilePath As String = Path.Combine(outputDirectory, $"_cleaned_{outputFileName}")

                ' ניקוי הקובץ
                If CleanupJSONFile(jsonFile, outputFilePath) Then
                    successfulFiles += 1
                Else
                    failedFiles += 1
                End If
            Next

            Console.WriteLine($"טיפול בהוראות הושלם: {successfulFiles} קובץ תלפות, {failedFiles} קובץ טלוש")

        Catch ex As Exception
            Console.WriteLine($"שגיאה בתהליך ההוראות: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Advanced cleanup with specific DeepFND format corrections
    ''' </summary>
    Public Shared Function AdvancedCleanup(jsonContent As String) As String
        Try
            ' שלב 1: ניקוי בסיסי
            Dim content As String = CleanupJSONContent(jsonContent)

            ' שלב 2: תיקון BoreholesData
            content = FixDeepFNDSpecificIssues(content)

            Return content
        Catch ex As Exception
            Console.WriteLine($"שגיאה בניקוי מתקדם: {ex.Message}")
            Return CleanupJSONContent(jsonContent)
        End Try
    End Function

    ''' <summary>
    ''' Fix DeepFND specific issues
    ''' </summary>
    Private Shared Function FixDeepFNDSpecificIssues(content As String) As String
        ' תיקון המערך של BoreholesData
        Dim pattern As String = """BoreholesData""\s*:\s*\[\s*([^\[\]]*?)\s*\]"
        content = Regex.Replace(content, pattern, Function(m)
                                                      Dim inner As String = m.Groups(1).Value
                                                      Return """BoreholesData"": [" & inner & "]"
                                                  End Function, RegexOptions.Singleline)

        Return content
    End Function

End Class
