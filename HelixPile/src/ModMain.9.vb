' Holds a per-support record of geometry, stiffness and per-stage results, plus small helpers:
' file-lock polling, a demo watermark, Su profile lookups and a version-string converter. The four
' Su routines share one lookup: only clay layers with at least one profile tag qualify, tags are
' tried in order against the profile list L, and the first profile whose soil index fits and which
' has a point at elevation Z decides the result. WaitFileToOpen builds on IsFileOpen, IsFileLocked
' and wait, polling at fixed steps up to a time limit.
Imports System.IO
Partial Module ModMain

    ''' <summary>
    ''' Assigning a Support copies its scalar fields, but the arrays stay shared references; each
    ''' array starts as Nothing and must be sized with ReDim before it is indexed.
    ''' </summary>
    Public Structure Support
        Public Type As Integer
        Public Index As Integer
        Public WallIndex As Integer
        Public WallIndexEnd As Integer
        Public WaleBeamIndex As Integer
        Public WaleBeamIndexEnd As Integer
        Public Z As Double
        Public X As Double
        Public IsActive() As Boolean
        Public Fx() As Double
        Public FxST() As Double
        Public FxEND() As Double
        Public IsPrestressed() As Boolean
        Public Prestress() As Double
        Public IsFixedatWall() As Boolean
        Public IsFixedatEnd() As Boolean
        Public AutoLength() As Boolean
        Public ResultsExist() As Boolean
        Public Flat() As Double
        Public M() As Double
        Public MxALL() As Double
        Public MxULT() As Double

        Public MyALL() As Double
        Public MyULT() As Double
        Public Angle As Double
        Public EI As Double
        Public EA As Double
        Public S As Double
        Public Lfree As Double
        Public Lfix As Double
        Public Rfix As Double
        Public LuH As Double
        Public LuV As Double
        Public UseCustomUnbraced As Boolean
        Public Kx As Double
        Public wL() As Double
        Public ThermalE() As Double
        Public StressCheck() As Double
        Public StressCheckGEO() As Double
        Public StressCheckSTR() As Double
        Public StressCheckMax As Double
        Public StressCheckMaxSTR As Double
        Public StressCheckMaxGEO As Double
        Public Pall() As Double
        Public Pult() As Double
        Public PallSTR() As Double
        Public PallGEO() As Double
        Public PultSTR() As Double
        Public PultGEO() As Double
        Public Rmax As Double
        Public Rmin As Double
        Public RmaxGlobal As Double
        Public RminGlobal As Double

        Public StressCheckMaxGlobal As Double
        Public StressCheckMaxSTRGlobal As Double
        Public StressCheckMaxGEOGlobal As Double
        Public iSTmaxCHK As Integer
        Public iSTmaxSTR As Integer
        Public iSTmaxGEO As Integer


        Public AllowTension As Boolean
        Public kROT As Double
        Public FSP_MAX As Double
        Public FSP_MIN As Double
        Public AnglePlane As Double

        Public ename As Double
        Public kT As Double
        Public UseElastoPlastic As Boolean
        Public UseMaterialStiff As Boolean
        Public MatIndex As Integer
        Public MatType As Integer
        Public ELPL_stiff As Double
        Public IsPile As Boolean
        Public IsPermanent As Boolean
        Public FS_ULT() As Double
        Public FS_GEO() As Double
        Public ML() As Double
        Public MR() As Double
        Public MCFactored() As Double
        Public MLfactored() As Double
        Public MRfactored() As Double
        Public MxULTtop() As Double
        Public VL() As Double
        Public VR() As Double
        Public VLfactored() As Double
        Public VRfactored() As Double
        Public VultL() As Double
        Public VultR() As Double
        Public MomentEffective As Double
        Public DetectPath As PathDetection.PathShape
        Public IsHelicalAnchor As Boolean
        Public IsSlave As Boolean
        Public TreatSlabAsPlug() As Boolean
        Public uBottom() As Double
        Public CapGEOcalc() As String
        Public CapSTRcalc() As String
    End Structure


    Public Structure ToleranceLimits
        Public TOL_TYPE As Integer
        Public TOL_PERCENT As Double
        Public TOL_MIN As Double
    End Structure

#Region "CHECKACCESS"
    ''' <summary>
    ''' Sets VersionDemo to True when the marker file exists under the TXTdata folder of
    ''' ParentDirectory; any file-system error is swallowed and leaves VersionDemo as it was.
    ''' </summary>
    Public Sub Exdmvrbychkfil()
        Try
            If My.Computer.FileSystem.FileExists(ParentDirectory & "TXTdata\Exdmvrbychkfil.txt") Then VersionDemo = True
        Catch ex As Exception

        End Try


    End Sub


#End Region
#Region "CHECKACCESS"
#End Region

#Region "GRAPHICS"
    ''' <summary>
    ''' Does nothing unless GeneralDemoMode is on. The note is four stacked copies of the three-line
    ''' text, drawn unrotated with a brush of alpha 35 out of 255 and centred on the middle of the
    ''' MyI bounds.
    ''' </summary>
    Public Sub DrawGeneralDemoModeNote(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, Xo As Double, Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        If MOD_ecense.GeneralDemoMode = False Then Exit Sub
        Dim TxtC As Color = Color.LightSlateGray
        Dim br As Brush = New SolidBrush(Color.FromArgb(35, Color.LightSlateGray))
        Dim TXT As String = "PROGRAM NOT LICENSED." & vbCrLf
        TXT += "PERSONAL/EDUCATIONAL" & vbCrLf & "   USE ONLY" & vbCrLf
        TXT = TXT & TXT & TXT & TXT
        Dim FNT As Font = New Font("Arial", 60)
        ' x grows from Xmin by XScale while y is measured down from Ymax, so a larger world Y
        ' lands higher; a centre of 5 with Xmin 0, XScale 10 and Xo 20 gives x = 70.
        GraphDrawing2.DrawRotatedText(g, TXT, 0, Xo + (0.5 * (MyI.Right + MyI.Left) - MyG.Xmin) * MyG.XScale, Yo + (MyG.Ymax - 0.5 * (MyI.Top + MyI.Bottom)) * MyG.YScale, FNT, br)
    End Sub
#End Region

    Public Sub wait(ByVal seconds As Single)
        ' Blocks the calling thread; CInt rounds the milliseconds, so 0.25 seconds gives 250 ms.
        System.Threading.Thread.Sleep(CInt(seconds * 1000))
    End Sub

    Public Function IsFileOpen(ByVal fileName As String) As Boolean
        Return IsFileOpen(New FileInfo(fileName))
    End Function
    Public Function IsFileOpen(ByVal file As FileInfo) As Boolean
        Try
            ' Opening with no sharing succeeds only when no other handle holds the file, and the
            ' handle is closed at once.
            file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            Return False
        Catch ex As IOException
            ' Only sharing and lock violations count as open here; any other failure, including a
            ' missing file, falls through to the final Return True.
            If IsFileLocked(ex) Then
                Return True
            End If
        Catch
        End Try

        Return True
    End Function
    Public Function IsFileLocked(exception As Exception) As Boolean
        ' The low 16 bits of the HRESULT carry the Win32 error code; 32 and 33 are the sharing and
        ' lock violations.
        Dim errorCode As Integer = Runtime.InteropServices.Marshal.GetHRForException(exception) And &HFFFF
        Return errorCode = 32 OrElse errorCode = 33
    End Function

    Public Function WaitFileToOpen(ByVal fileName As String, ByRef StepsBetweenChecks As Single, ByRef timeMax As Single) As Boolean
        Dim TotalTimeWaited As Single = 0.0!
        ' Tests before each wait, so with a step of 0.5 and a limit of 2 the file is checked at 0,
        ' 0.5, 1 and 1.5 seconds before False is returned.
        Do While TotalTimeWaited < timeMax
            If Not IsFileOpen(fileName) Then Return True


            wait(StepsBetweenChecks)
            TotalTimeWaited += StepsBetweenChecks
        Loop

        Return False
    End Function
    Public Function WaitIfFileExists(ByRef fileName As String, ByRef timStep As Single, ByRef timeMax As Single)
        Dim TotalTimeWaited As Double
        ' Existence is tested before the time limit, so with a step of 1 and a limit of 3 the file
        ' is checked at 0, 1, 2 and 3 seconds, and a file appearing at the last check still
        ' returns True.
        Do While My.Computer.FileSystem.FileExists(fileName) = False
            If TotalTimeWaited >= timeMax Then Return False

            wait(timStep)
            TotalTimeWaited += timStep
        Loop
        Return True
    End Function
    Public Function GetTransparentColor(ByRef TransParentLevel As Double, ByRef C As Color) As Color


        ' TransParentLevel becomes the alpha channel and must round into 0 to 255, as
        ' Color.FromArgb rejects values outside it; 128 gives a half-opaque copy of C.
        Return System.Drawing.Color.FromArgb(CInt(TransParentLevel), CInt(C.R), CInt(C.G), CInt(C.B))
    End Function



#Region "SU PROFILES"
    Public Function ReturnSuProfilePointAtEL(ByRef MySL As EarthPressure.SoilLayer2, ByRef MySoilIndex As Integer, ByRef MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Z As Double, ByRef L As List(Of ProfileStore.Profile)) As ProfileStore.ProfilePoint
        ' Returns the matching point itself, or Nothing when tags, soil type or elevation give no
        ' match.
        If DS.SuProfileTags.Count = 0 Then Return Nothing
        If MySL.SoilType <> MODsoils.SoilType.CLAY Then Return Nothing
        For Each t In DS.SuProfileTags
            Dim uprof = ProfileStore.Profile.ReturnFromTag(t, L)
            If uprof Is Nothing Then Continue For
            ' A profile with SoilIndex 0 applies to every soil; any other value limits it to the
            ' layer with that index.
            If uprof.SoilIndex <> 0 Then
                If uprof.SoilIndex <> MySoilIndex Then
                    Continue For
                End If
            End If
            Dim pt = uprof.ReturnValueAtElevation(Z)
            If pt Is Nothing Then Continue For
            Return pt
        Next
        Return Nothing
    End Function

    Public Sub AdjustForSoilSuProfiles(ByRef MySL As EarthPressure.SoilLayer2, ByRef MySoilIndex As Integer, ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Z As Double, ByRef L As List(Of ProfileStore.Profile))
        AdjustForSoilSuProfiles(MySL, MySoilIndex, MyN, MyB, DS.SuProfileTags, Z, L)

    End Sub
    Public Sub AdjustForSoilSuProfiles(ByRef MySL As EarthPressure.SoilLayer2, ByRef MySoilIndex As Integer, ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef SuTags As List(Of String), ByRef Z As Double, ByRef L As List(Of ProfileStore.Profile))
        If SuTags.Count = 0 Then Exit Sub
        If MySL.SoilType <> MODsoils.SoilType.CLAY Then Exit Sub
        For Each t In SuTags
            Dim uprof = ProfileStore.Profile.ReturnFromTag(t, L)
            If uprof Is Nothing Then Continue For
            If uprof.SoilIndex <> 0 Then
                If uprof.SoilIndex <> MySoilIndex Then
                    Continue For
                End If
            End If
            Dim pt = uprof.ReturnValueAtElevation(Z)
            If pt Is Nothing Then Continue For
            ' Overwrites the layer in place from the first matching point; with no match the layer
            ' is left untouched.
            MySL.Cohesion = pt.SuValue
            MySL.OCR = pt.OCR
            Exit Sub
        Next

    End Sub
    Public Function ReturnSuProfiles(ByRef InitVal As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySoilIndex As Integer, ByRef MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Z As Double, ByRef L As List(Of ProfileStore.Profile), ByRef MyOCR As Double) As Double
        ' Without a match InitVal comes back and MyOCR keeps its incoming value.
        If DS.SuProfileTags.Count = 0 Then Return InitVal
        If MySL.SoilType <> MODsoils.SoilType.CLAY Then Return InitVal
        For Each t In DS.SuProfileTags
            Dim uprof = ProfileStore.Profile.ReturnFromTag(t, L)
            If uprof Is Nothing Then Continue For
            If uprof.SoilIndex <> 0 Then
                If uprof.SoilIndex <> MySoilIndex Then
                    Continue For
                End If
            End If
            Dim pt = uprof.ReturnValueAtElevation(Z)
            If pt Is Nothing Then Continue For
            MyOCR = pt.OCR
            Return pt.SuValue
        Next
        Return InitVal
    End Function

    Public Sub AdjustForSoilSpringSuProfiles(ByRef SP As SoilMath.SoilData2, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySoilIndex As Integer, ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Z As Double, ByRef L As List(Of ProfileStore.Profile), ByRef LF_SU As Double)
        If DS.SuProfileTags.Count = 0 Then Exit Sub
        If MySL.SoilType <> MODsoils.SoilType.CLAY Then Exit Sub
        For Each t In DS.SuProfileTags
            Dim uprof = ProfileStore.Profile.ReturnFromTag(t, L)
            If uprof Is Nothing Then Continue For
            If uprof.SoilIndex <> 0 Then
                If uprof.SoilIndex <> MySoilIndex Then
                    Continue For
                End If
            End If
            Dim pt = uprof.ReturnValueAtElevation(Z)
            If pt Is Nothing Then Continue For
            ' The profile value is scaled by ConvC and divided by LF_SU; Su 60 with ConvC 1 and
            ' LF_SU 1.5 stores 40 in SP.c(MyN), while the OCR goes to the layer.
            SP.c(MyN) = pt.SuValue * DS.ProjectInfo.ConvC / LF_SU
            MySL.OCR = pt.OCR
            Exit Sub
        Next

    End Sub
#End Region

#Region "DeepExCloud"

    Public Sub CheckAnalysisStabilityWarning502()
        ' Counts only when VersionRelease is True: RunsDX rises by one each time ExamineDXchecks
        ' fails.
        If VersionRelease = False Then Exit Sub

        If Not ExamineDXchecks() Then RunsDX = RunsDX + 1

    End Sub
    Public Function ExamineDXchecks() As Boolean
        ' Days is the whole-day part of the span and Abs ignores its direction, so a gap of 1 day
        ' 23 hours passes while 2 full days either way fails.
        If System.Math.Abs(DateTime.Now.Subtract(TimeDX).Days) > 1 Then
            Return False
        Else
            Return True
        End If

    End Function
    Public Function GetApplicationVersionToDouble(ByRef v As String) As Double
        ' Each one-character part is padded to two digits before the parts are joined and
        ' converted, so "3.5.12" becomes "030512" and then 30512; parts of three or more
        ' characters are joined unpadded.
        Dim sA As String() = v.Split(".")
        Dim nn As Integer = sA.GetUpperBound(0), vv As String = ""
        Dim I As Integer, RES(nn) As Double
        For I = 0 To nn
            If sA(I).Count = 1 Then sA(I) = "0" & sA(I)
            vv &= sA(I)
        Next
        Return CDbl(vv)

    End Function

#End Region


End Module
