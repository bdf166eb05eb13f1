Module MOD_LoadTest
    ''' <summary>
    ''' Module-level lists of records; RemoveAt sets them to Nothing when the last record is
    ''' removed.
    ''' </summary>
    Public LoadTestRecords() As LoadTest
    Public LoadTestRecordsLat() As LoadTest

    ''' <summary>
    ''' One load test record. PY holds parallel arrays of load P and displacement y of equal length,
    ''' and Nothing means no points.
    ''' </summary>
    Public Class LoadTest
        Public Name As String
        Public MyDate As Date
        Public MyOperator As String
        Public MyCompany As String
        Public IsTensionTest As Boolean
        Public PY As PYresponse

        Public IsLateralLoadTest As Boolean
        Public LoadTestType As Integer = 0
        Public Const LoadTestType_STD As Integer = 0
        Public Const LoadTestType_OST As Integer = 1
        Public Const LoadTestType_STA As Integer = 2
        Public Const LoadTestType_CAP As Integer = 3
        Public Const LoadTestCode_STD As String = "STD"
        Public Const LoadTestCode_OST As String = "OST"
        Public Const LoadTestCode_STA As String = "STA"
        Public Const LoadTestCode_CAP As String = "CAP"
        Public Const LoadTestDesc_STD As String = "Static"
        Public Const LoadTestDesc_OST As String = "Osterberg"
        Public Const LoadTestDesc_STA As String = "Statnamic"
        Public Const LoadTestDesc_CAP As String = "CapWap"
        Public LoadType As Integer = 0         'AXIAL COMPRESSION-TENSION (B) - AXIAL COMPRESSION (C) - AXIAL TENSION (T)
        Public Const LoadType_B As Integer = 0
        Public Const LoadType_C As Integer = 1
        Public Const LoadType_T As Integer = 2
        Public Const LoadTypeCode_B As String = "B"
        Public Const LoadTypeCode_C As String = "C"
        Public Const LoadTypeCode_T As String = "T"
        Public Const LoadTypeDesc_B As String = "Compression-Tension"
        Public Const LoadTypeDesc_C As String = "Compression"
        Public Const LoadTypeDesc_T As String = "Tension"

        Public PileID As String = ""
        Public Sub New()
            Name = "Load test"
            MyDate = Today
            MyOperator = " "
            MyCompany = " "
            IsTensionTest = False
            IsLateralLoadTest = False
            PY.P = Nothing
            PY.y = Nothing

        End Sub

        ''' <summary>
        ''' Creates S2 if it is Nothing. The point arrays are new arrays, so S2 does not share them
        ''' with this record.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As LoadTest)
            '-----------------------------------------
            On Error Resume Next
            If S2 Is Nothing Then S2 = New LoadTest()
            S2.Name = Name
            S2.PileID = PileID
            S2.MyDate = MyDate
            S2.MyOperator = MyOperator
            S2.MyCompany = MyCompany
            S2.IsTensionTest = IsTensionTest
            S2.IsLateralLoadTest = IsLateralLoadTest
            S2.LoadTestType = LoadTestType
            S2.LoadType = LoadType


            S2.PY.P = Nothing
            S2.PY.y = Nothing
            ' -1 makes the loop run zero times, leaving S2 with Nothing arrays when there are no
            ' points.
            Dim myUB As Integer = -1
            If PY.P IsNot Nothing Then

                ' y is sized from the bound of P; the two arrays are kept the same length.
                myUB = PY.P.GetUpperBound(0)
                ReDim S2.PY.P(myUB)
                ReDim S2.PY.y(myUB)
            End If
            Dim i As Integer
            For i = 0 To myUB
                S2.PY.y(i) = PY.y(i)
                S2.PY.P(i) = PY.P(i)
            Next

        End Sub

        ''' <summary>
        ''' Element names must match the Case labels in ReadFromXML, including "IsTenstionTest" and
        ''' "IsLateralLoatTest", or saved files will not read back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("LoadTestRecord")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            ' The date is stored as an OLE Automation date number with the time dropped, so it is
            ' a whole number.
            w.WriteElementString("MyDate", MyDate.Date.ToOADate)
            w.WriteElementString("MyOperator", MyOperator)
            w.WriteElementString("MyCompany", MyCompany)
            w.WriteElementString("IsTenstionTest", IsTensionTest)
            w.WriteElementString("IsLateralLoatTest", IsLateralLoadTest)
            w.WriteElementString("LoadTestType", LoadTestType)
            Dim myUB As Integer = -1
            If PY.P IsNot Nothing Then myUB = PY.P.GetUpperBound(0)
            ' Points holds the upper bound, not the count: 3 points write 2 and no points write
            ' -1. ReadFromXML sizes the arrays from this value.
            w.WriteElementString("Points", myUB)

            Dim i As Integer
            If myUB >= 0 Then
                w.WriteStartElement("PointData")
                ' ReadFromXML reads the ID attribute of every child of PointData, so each point
                ' must carry one.
                w.WriteAttributeString("ID", myUB)
                For i = 0 To myUB
                    w.WriteStartElement("PY_Point")
                    w.WriteAttributeString("ID", i)
                    w.WriteElementString("P", PY.P(i))
                    w.WriteElementString("Y", PY.y(i))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub

        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)

            ' Elements may come in any order, except that Points must come before PointData,
            ' because PointData writes into the arrays sized by Points. Unknown elements are
            ' ignored.
            For Each x As Xml.XmlNode In XL.ChildNodes
                Dim myUB As Integer
                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText
                    Case "MyDate"
                        ' Text is converted implicitly; non-numeric text throws to the caller,
                        ' because this sub has no handler.
                        Dim D As Double = x.InnerText
                        MyDate = Date.FromOADate(D)
                    Case "MyOperator"
                        MyOperator = x.InnerText
                    Case "MyCompany"
                        MyCompany = x.InnerText
                    ' Both spellings are accepted.
                    Case "IsTensionTest", "IsTenstionTest"
                        IsTensionTest = x.InnerText
                    Case "IsLateralLoatTest"
                        IsLateralLoadTest = x.InnerText
                    Case "LoadTestType"
                        LoadTestType = x.InnerText
                    Case "Points"
                        ' ReDim without Preserve, so a later Points element discards any points
                        ' read before it.
                        myUB = x.InnerText
                        If myUB >= 0 Then
                            ReDim PY.P(myUB)
                            ReDim PY.y(myUB)
                        Else
                            PY.P = Nothing
                            PY.y = Nothing
                        End If
                    Case "PointData"
                        Dim x2, x3 As Xml.XmlNode
                        For Each x2 In x
                            ' A child without an ID attribute throws, and an ID above the Points
                            ' bound throws when it is stored.
                            Dim MyID As Integer = x2.Attributes("ID").InnerText
                            Select Case x2.LocalName
                                Case "PY_Point"
                                    For Each x3 In x2.ChildNodes
                                        Select Case x3.LocalName
                                            Case "P"
                                                PY.P(MyID) = x3.InnerText
                                            Case "Y"
                                                PY.y(MyID) = x3.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Inserts at index iIns and shifts later points right. P={10,20,30} with iIns=1 and 15
        ''' becomes {10,15,20,30}, and iIns equal to the old count appends. A negative iIns does
        ''' nothing, and errors, including having no points, return without being raised.
        ''' </summary>
        Public Sub InsertPoint(ByRef iIns As Integer, ByRef VALinsP As Double, ByRef VALinsY As Double)
            On Error GoTo MyErr
            Dim iUB, i As Integer
            iUB = PY.P.GetUpperBound(0)
            If iIns < 0 Then
                'Nothing to do
            Else
                iUB = iUB + 1
                ReDim Preserve PY.P(iUB)
                ReDim Preserve PY.y(iUB)
                ' Shifting from the end downward moves every value before its slot is overwritten.
                For i = iUB To iIns + 1 Step -1
                    PY.P(i) = PY.P(i - 1)
                    PY.y(i) = PY.y(i - 1)
                Next
                PY.P(iIns) = VALinsP
                PY.y(iIns) = VALinsY
            End If
MyExit:

            Exit Sub
MyErr:
            Dim e As Exception = Err.GetException
            GoTo MyExit

        End Sub

        ''' <summary>
        ''' The first line is treated as a header. Each later line gives load in column 0 and
        ''' displacement in column 1, separated by tabs. The file number is closed first in case it
        ''' is still open, and again on exit. Any error ends the import and keeps the points read so
        ''' far.
        ''' </summary>
        Public Sub ImportFromTabFile(ByRef nFile As Integer, ByRef FName As String, ByRef SPR As LoadTest)
            FileClose(nFile)


            On Error GoTo MyErr
            FileOpen(nFile, FName, OpenMode.Input)
            Dim Record As String
            Dim i As Integer
            Dim Sarr() As String
            i = -1
            SPR = New LoadTest()
            ' The name is the file name without its folder, with the extension kept:
            ' "C:\data\T1.txt" gives "T1.txt".
            SPR.Name = FName.Substring(FName.LastIndexOf("\") + 1, FName.Length - FName.LastIndexOf("\") - 1)
            While Not EOF(nFile)
                Record = LineInput(nFile)
                Sarr = Record.Split(vbTab)
                ' i starts at -1 so the header line is read but not stored, and the first data row
                ' goes to index 0.
                If i <> -1 Then
                    Dim vP As Double = CDbl(Sarr(0))
                    Dim vY As Double = CDbl(Sarr(1))
                    ReDim Preserve SPR.PY.P(i)
                    ReDim Preserve SPR.PY.y(i)
                    SPR.PY.P(i) = vP
                    SPR.PY.y(i) = vY
                End If
                i = i + 1
            End While
MyErr:
            FileClose(nFile)

        End Sub

        ''' <summary>
        ''' Scaling is applied on every call, so calling twice applies the factors twice. Rounding
        ''' happens after scaling: 12.345 with F=2 and rF=1 gives 24.7.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If PY.P IsNot Nothing Then
                Dim UB As Integer
                Dim i As Integer
                UB = PY.P.GetUpperBound(0)
                For i = 0 To UB
                    PY.P(i) *= U.PoissonRatio
                    PY.y(i) *= U.Dx
                Next
                If DoRound Then
                    For i = 0 To PY.P.GetUpperBound(0)
                        PY.P(i) = Math.Round(PY.P(i), U.rF)
                        PY.y(i) = Math.Round(PY.y(i), U.j)
                    Next
                End If
            End If

        End Sub
        ''' <summary>
        ''' S is indexed (column, row). ReDim Preserve can only change the last dimension, so S must
        ''' be Nothing or already have a first-dimension bound of 2.
        ''' </summary>
        Public Sub GenerateTable(ByRef S As String(,))
            Dim UB As Integer = -1
            If PY.P IsNot Nothing Then UB = PY.P.GetUpperBound(0)
            ReDim Preserve S(2, UB + 1)
            S(0, 0) = "Step"
            S(1, 0) = "Load P (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            S(2, 0) = "Settlement y (" & MOD_3D_Project.GeneralInfo.UnitD & ")"
            Dim i As Integer
            If UB >= 0 Then
                For i = 0 To UB
                    Dim Step0 As Integer = i + 1
                    S(0, i + 1) = i
                    S(1, i + 1) = Math.Round(PY.P(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    ' Displacement is shown with one more decimal than the RoundDX setting.
                    S(2, i + 1) = Math.Round(PY.y(i), MOD_3D_Project.Project3D.GeneralInfo.RoundDX + 1)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Removes T(iDEL) by copying each later record onto the one before it and then shrinking
        ''' the array. The objects at iDEL and above are overwritten in place, and one element
        ''' leaves T as Nothing.
        ''' </summary>
        Public Sub RemoveAt(ByRef iDEL As Integer, ByRef T() As LoadTest)

            If T Is Nothing Then Exit Sub
            Dim i, UB As Integer
            UB = T.GetUpperBound(0)
            If UB = 0 Then
                T = Nothing
                Exit Sub
            End If
            For i = iDEL To UB - 1
                T(i + 1).CopyTo(T(i))
            Next
            ReDim Preserve T(UB - 1)
        End Sub

        ''' <summary>
        ''' Points are copied into new arrays, so the curve does not share the record's arrays.
        ''' Errors are caught and not raised.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateral(ByRef CVP_PY As correlationControl.CorrelationValuePicker, ByRef MyN As Integer)
            On Error GoTo MyErr
            If PY.P Is Nothing Then GoTo MyExit
            Dim UB, i As Integer
            UB = PY.P.GetUpperBound(0)
            Dim PV(UB), Y(UB) As Double
            For i = 0 To UB
                PV(i) = PY.P(i)
                Y(i) = PY.y(i)
            Next
            Dim GC As correlationControl.GraphCurve
            GC = New correlationControl.GraphCurve("Load test: " & Name, Color.Black, Y, PV)
            GC.ShowMarker = True
            GC.Symbol = ZedGraph.SymbolType.Circle
            CVP_PY.addCurve(GC, True)
            CVP_PY.showPanel(False)
MyExit:
            Exit Sub
MyErr:
            Dim ex As Exception = Err.GetException()

        End Sub

        ''' <summary>
        ''' Lấy mã loại tải trọng từ Integer (0=STD, 1=OST, 2=STA)
        ''' </summary>
        ''' <param name="testType">Loại tải trọng dạng Integer</param>
        ''' <returns>Mã loại tải trọng dạng String (STD, OST, STA)</returns>
        Public Function GetLoadTestCode(ByVal testType As Integer) As String
            Select Case testType
                Case LoadTestType_STD
                    Return LoadTestCode_STD
                Case LoadTestType_OST
                    Return LoadTestCode_OST
                Case LoadTestType_STA
                    Return LoadTestCode_STA
                Case LoadTestType_CAP
                    Return LoadTestCode_CAP
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Lấy mô tả của loại tải trọng từ Integer (0=STD, 1=OST, 2=STA, 3=CAP)
        ''' </summary>
        ''' <param name="testType">Loại tải trọng dạng Integer</param>
        ''' <returns>Mô tả của loại tải trọng</returns>
        Public Function GetLoadTestDescription(ByVal testType As Integer) As String
            Select Case testType
                Case LoadTestType_STD
                    Return LoadTestDesc_STD
                Case LoadTestType_OST
                    Return LoadTestDesc_OST
                Case LoadTestType_STA
                    Return LoadTestDesc_STA
                Case LoadTestType_CAP
                    Return LoadTestDesc_CAP
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Chuyển đổi từ mã loại tải trọng sang Integer
        ''' </summary>
        ''' <param name="code">Mã loại tải trọng (STD, OST, STA, CAP)</param>
        ''' <returns>Giá trị Integer tương ứng, -1 nếu không tìm thấy</returns>
        Public Function GetLoadTestType(ByVal code As String) As Integer
            ' Matching happens after Trim and ToUpper, so " ost" matches. A Nothing code throws.
            Select Case code.Trim().ToUpper()
                Case LoadTestCode_STD
                    Return LoadTestType_STD
                Case LoadTestCode_OST
                    Return LoadTestType_OST
                Case LoadTestCode_STA
                    Return LoadTestType_STA
                Case LoadTestCode_CAP
                    Return LoadTestType_CAP
                Case Else
                    Return -1
            End Select
        End Function

        ''' <summary>
        ''' Chuyển đổi từ mã loại tải trọng sang mô tả
        ''' </summary>
        ''' <param name="code">Mã loại tải trọng (STD, OST, STA, CAP)</param>
        ''' <returns>Mô tả của loại tải trọng</returns>
        Public Function GetLoadTestDescriptionFromCode(ByVal code As String) As String
            ' An unknown code gives -1, which maps to an empty description.
            Dim testType As Integer = GetLoadTestType(code)
            Return GetLoadTestDescription(testType)
        End Function

        ''' <summary>
        ''' Lấy mã loại dạng tải từ Integer (0=B, 1=C, 2=T)
        ''' </summary>
        ''' <param name="loadType">Loại dạng tải dạng Integer</param>
        ''' <returns>Mã loại dạng tải dạng String (B, C, T)</returns>
        Public Function GetLoadTypeCode(ByVal loadType As Integer) As String
            Select Case loadType
                Case LoadType_B
                    Return LoadTypeCode_B
                Case LoadType_C
                    Return LoadTypeCode_C
                Case LoadType_T
                    Return LoadTypeCode_T
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Lấy mô tả của loại dạng tải từ Integer (0=B, 1=C, 2=T)
        ''' </summary>
        ''' <param name="loadType">Loại dạng tải dạng Integer</param>
        ''' <returns>Mô tả của loại dạng tải</returns>
        Public Function GetLoadTypeDescription(ByVal loadType As Integer) As String
            Select Case loadType
                Case LoadType_B
                    Return LoadTypeDesc_B
                Case LoadType_C
                    Return LoadTypeDesc_C
                Case LoadType_T
                    Return LoadTypeDesc_T
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Chuyển đổi từ mã loại dạng tải sang Integer
        ''' </summary>
        ''' <param name="code">Mã loại dạng tải (B, C, T)</param>
        ''' <returns>Giá trị Integer tương ứng, -1 nếu không tìm thấy</returns>
        Public Function GetLoadTypeFromCode(ByVal code As String) As Integer
            Select Case code.Trim().ToUpper()
                Case LoadTypeCode_B
                    Return LoadType_B
                Case LoadTypeCode_C
                    Return LoadType_C
                Case LoadTypeCode_T
                    Return LoadType_T
                Case Else
                    Return -1
            End Select
        End Function

        ''' <summary>
        ''' Chuyển đổi từ mã loại dạng tải sang mô tả
        ''' </summary>
        ''' <param name="code">Mã loại dạng tải (B, C, T)</param>
        ''' <returns>Mô tả của loại dạng tải</returns>
        Public Function GetLoadTypeDescriptionFromCode(ByVal code As String) As String
            Dim loadTypeInt As Integer = GetLoadTypeFromCode(code)
            Return GetLoadTypeDescription(loadTypeInt)
        End Function

        ''' <summary>
        ''' Matching is case-insensitive and returns the first match, or -1 when T is Nothing or
        ''' nothing matches.
        ''' </summary>
        Public Shared Function ReturnIndexFromPileID(ByRef L() As LoadTest, ByRef MyID As String) As Integer
            If L Is Nothing Then Return -1
            Dim i, UB As Integer
            UB = L.GetUpperBound(0)
            For i = 0 To UB
                If L(i).PileID.ToLower = MyID.ToLower Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Returns Nothing when L is Nothing, and an empty list when nothing matches.
        ''' </summary>
        Public Shared Function ReturnListFromPileID(ByRef L() As LoadTest, ByRef MyID As String) As List(Of Integer)
            If L Is Nothing Then Return Nothing
            Dim LL As New List(Of Integer)
            Dim i, UB As Integer
            UB = L.GetUpperBound(0)
            For i = 0 To UB
                If L(i).PileID.ToLower = MyID.ToLower Then
                    LL.Add(i)
                End If
            Next
            Return LL
        End Function

        ''' <summary>
        ''' Tự động xác định loại dạng tải từ dữ liệu độ lún
        ''' </summary>
        ''' <returns>Loại dạng tải: 0=Compression-Tension, 1=Compression, 2=Tension</returns>
        Public Function GetLoadTypeFromDisplacementSum() As Integer
            If PY.y Is Nothing Then
                ' Mặc định là Compression nếu không có dữ liệu độ lún
                Return LoadType_C
            End If

            ' The sign of the sum decides: y={0,-1,-2} sums to -3 and gives Tension, and a sum of
            ' 0 gives Compression. LoadType_B is never returned.
            Dim sumDisplacement As Double = GeometryHelpers.ArraySum(PY.y)

            ' Tổng độ lún >= 0: Compression
            If sumDisplacement >= 0 Then
                Return LoadType_C ' Compression
            Else
                ' Tổng độ lún < 0: Tension
                Return LoadType_T ' Tension
            End If
        End Function

        ''' <summary>
        ''' Trích xuất đường cong gốc của PTLs (chỉ giữ các điểm có xu hướng tăng dần)
        ''' </summary>
        ''' <returns>PYresponse với đường cong gốc</returns>
        Public Function ExtractVirginCurve() As MOD_HelicalPileResults.PYresponse
            Return ExtractVirginCurveShared(PY)
        End Function

        ''' <summary>
        ''' Trích xuất đường cong gốc từ dữ liệu PTL (chỉ giữ các điểm có xu hướng tăng dần)
        ''' </summary>
        ''' <param name="PTL">Dữ liệu đường cong</param>
        ''' <returns>PYresponse với đường cong gốc</returns>
        Public Shared Function ExtractVirginCurveShared(ByVal PTL As MOD_HelicalPileResults.PYresponse) As MOD_HelicalPileResults.PYresponse
            ' Keeps the first point and then each point whose load is above every load kept so
            ' far, which drops unload and reload steps. P={0,50,100,60,100,150} keeps
            ' {0,50,100,150}; the second 100 is not above the peak, so it is dropped.
            Dim R_VirginCurve As MOD_HelicalPileResults.PYresponse

            Dim validPoints As New List(Of Double)
            Dim validDisplacements As New List(Of Double)

            Dim maxDisp As Double = Double.MinValue
            Dim MaxLoad As Double = Double.MinValue
            ' y must be at least as long as P; a Nothing P throws and an empty P returns empty
            ' arrays.
            For i As Integer = 0 To PTL.P.Length - 1
                Dim currentLoad As Double = PTL.P(i)
                Dim currentDisp As Double = PTL.y(i)

                ' Kiểm tra xem điểm này có lớn hơn điểm trước đó không
                If i = 0 Then
                    ' Thêm điểm đầu tiên
                    validPoints.Add(currentLoad)
                    validDisplacements.Add(currentDisp)
                    maxDisp = currentDisp ' Cập nhật maxDisp
                    MaxLoad = currentLoad
                Else
                    ' Thêm điểm nếu tải trọng lớn hơn tải trọng lớn nhất hiện tại
                    If currentLoad > MaxLoad Then
                        validPoints.Add(currentLoad)
                        validDisplacements.Add(currentDisp)
                        MaxLoad = currentLoad ' Cập nhật MaxLoad
                        maxDisp = Math.Max(maxDisp, currentDisp)
                    End If
                End If
            Next
            ' Chuyển đổi thành mảng kết quả
            R_VirginCurve.P = validPoints.ToArray
            R_VirginCurve.y = validDisplacements.ToArray

            ' Giữ nguyên tên và vị trí
            R_VirginCurve.Name = PTL.Name
            R_VirginCurve.POS = PTL.POS

            Return R_VirginCurve
        End Function

        ''' <summary>
        ''' Extract envelope curve trong đó có maxY rồi đến giá trị trước maxY và sau maxY có load thay đổi không quá ngưỡng cho phép
        ''' </summary>
        ''' <param name="Tolerance">Ngưỡng cho phép thay đổi tải trọng giữa các điểm liên tiếp (mặc định = 5)</param>
        ''' <returns>PYresponse với đường cong phân tích</returns>
        Public Function ExtractEnvelopeWithMaxSettlement(Optional ByVal Tolerance As Double = 5) As MOD_HelicalPileResults.PYresponse
            Return ExtractEnvelopeWithMaxSettlementShared(PY, Tolerance)
        End Function
        ''' <summary>
        ''' Extract envelope curve trong đó có maxY rồi đến giá trị trước maxY và sau maxY có load thay đổi không quá ngưỡng cho phép
        ''' </summary>
        ''' <param name="PT">Dữ liệu đường cong đầu vào</param>
        ''' <param name="Tolerance">Ngưỡng cho phép thay đổi tải trọng giữa các điểm liên tiếp (mặc định = 5)</param>
        ''' <returns>PYresponse với đường cong phân tích</returns>
        Public Shared Function ExtractEnvelopeWithMaxSettlementShared(ByVal PT As MOD_HelicalPileResults.PYresponse, Optional ByVal Tolerance As Double = 5) As MOD_HelicalPileResults.PYresponse
            ' Keeps the first point, then any point whose load is above the last kept load, or
            ' whose load is within Tolerance of it while its displacement is more than 0.5 above
            ' the last kept displacement. Tolerance and 0.5 are in the units of the stored data,
            ' and an empty P throws here.
            Dim validPoints As New List(Of Double)
            Dim validDispl As New List(Of Double)

            ' Thêm điểm đầu tiên
            validPoints.Add(PT.P(0))
            validDispl.Add(PT.y(0))


            For i As Integer = 1 To PT.P.Length - 1
                ' Both differences are taken against the last kept point, not the previous raw
                ' point.
                Dim dxLoad As Double = PT.P(i) - validPoints(validPoints.Count - 1)
                Dim dyDisp As Double = PT.y(i) - validDispl(validDispl.Count - 1)
                If PT.P(i) > validPoints(validPoints.Count - 1) Then
                    validPoints.Add(PT.P(i))
                    validDispl.Add(PT.y(i))
                Else
                    If System.Math.Abs(dxLoad) <= Tolerance AndAlso dyDisp > 0.5 Then
                        validPoints.Add(PT.P(i))
                        validDispl.Add(PT.y(i))
                    End If

                End If
            Next


            ' Tìm điểm có y lớn nhất
            Dim maxDisp As Double
            ' Ties keep the earliest index.
            Dim maxDispIndex As Integer = 0 ' Khởi tạo index của maxDisp
            For i As Integer = 1 To PT.y.Length - 1
                If PT.y(i) > PT.y(maxDispIndex) Then
                    maxDispIndex = i
                End If
            Next
            ' From here maxDisp holds the load at the point of largest y, not a displacement.
            maxDisp = PT.P(maxDispIndex)
            Dim maxDispl = PT.y(maxDispIndex)
            ' Thêm điểm có y lớn nhất nếu y lớn hơn y của điểm cuối cùng
            If maxDispl > validDispl.Last Then
                validPoints.Add(maxDisp)
                validDispl.Add(maxDispl)
            End If

            ' Hạ các giá trị tải lớn hơn tải tại điểm có y lớn nhất xuống dưới giá trị đó
            For i As Integer = 0 To validPoints.Count() - 2
                If validPoints(i) > maxDisp Then
                    validPoints(i) = maxDisp - 0.01 * (validPoints.Count() - i)
                End If
            Next

            ' Tạo PYresponse mới và trả về
            Dim Result0 As New MOD_HelicalPileResults.PYresponse With {
                .P = validPoints.ToArray(),
                .y = validDispl.ToArray(),
                .POS = PT.POS,
                .Name = PT.Name
            }


            Return Result0
        End Function

        ''' <summary>
        ''' Kiểm tra xem pile có chạm đến failure dựa trên giảm stiffness đột ngột hoặc độ lún vượt quá ngưỡng
        ''' Let P be the vector of loads.
        ''' Let y be the vector of settlements.
        ''' Let Δload ∈ ΔP and Δdisp ∈ Δy.
        ''' Compute initial linear stiffness:
        ''' initstiff ← Max(Δload / Δdisp).
        ''' Compute last linear stiffness:
        ''' laststiff ← average(Δload / Δdisp for the last segments).
        ''' Check:
        ''' If laststiff / initstiff < 0.2 or Max(y) ≥ 50mm:
        ''' → Failure detected.
        ''' </summary>
        ''' <param name="stiffnessDropThreshold">Ngưỡng giảm stiffness đột ngột (mặc định 20% so với độ cứng ban đầu)</param>
        ''' <param name="settlementThreshold">Ngưỡng độ lún (mặc định 0.05 = 50mm)</param>
        ''' <returns>True nếu pile đã chạm đến failure</returns>
        Public Function HasPileReachedFailure(Optional ByVal stiffnessDropThreshold As Double = 0.2, Optional ByVal settlementThreshold As Double = 0.05) As Boolean
            ' Needs at least 5 points, otherwise the result is False. Only segments with a
            ' positive displacement step count toward either stiffness.
            Dim loads() As Double = PY.P
            Dim displacements() As Double = PY.y

            If loads Is Nothing OrElse displacements Is Nothing OrElse loads.Length < 5 OrElse displacements.Length < 5 Then
                Return False
            End If

            Dim numPoints As Integer = loads.Length
            Dim initStiff As Double = 0
            Dim lastStiff As Double = 0

            ' Tính toán txtIniStiff: max(Δload/Δdisp)
            For i As Integer = 1 To numPoints - 1
                Dim deltaLoad As Double = loads(i) - loads(i - 1)
                Dim deltaDisp As Double = displacements(i) - displacements(i - 1)

                If deltaDisp > 0 Then
                    Dim currentStiff As Double = deltaLoad / deltaDisp
                    If currentStiff > initStiff Then
                        initStiff = currentStiff
                    End If
                End If
            Next

            ' Tính trung bình cho 3 segments cuối cùng
            Dim lastStiffCount As Integer = 0
            ' With 5 or more points this covers the last three segments. Slopes 100, 80, 60, 15,
            ' 10, 5 give initStiff 100 and lastStiff (15+10+5)/3 = 10, a ratio of 0.1, which is
            ' below 0.2 and reports failure.
            For i As Integer = Math.Max(1, numPoints - 3) To numPoints - 1
                Dim deltaLoad As Double = loads(i) - loads(i - 1)
                Dim deltaDisp As Double = displacements(i) - displacements(i - 1)

                If deltaDisp > 0 Then
                    lastStiff += deltaLoad / deltaDisp
                    lastStiffCount += 1
                End If
            Next
            If lastStiffCount > 0 Then
                lastStiff /= lastStiffCount
            End If
            ' When no segment has a positive displacement step, both stiffnesses stay 0 and the
            ' ratio is NaN, which fails the < test, so the settlement check alone decides.
            Dim stiffnessRatio As Double = lastStiff / initStiff
            ' The largest y is compared with settlementThreshold with no unit conversion, so the
            ' threshold must be in the unit of the stored y.
            Dim maxSettlement As Double = displacements.Max()
            ' Điều kiện failure
            If stiffnessRatio < stiffnessDropThreshold OrElse maxSettlement >= settlementThreshold Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Dời điểm đầu của y về 0 (dời toàn bộ đường cong lên hoặc xuống)
        ''' </summary>
        Public Sub MoveToZeroPt()
            ' Shifts every y so the first becomes 0: {2,5,9} becomes {0,3,7}. An empty,
            ' non-Nothing array throws.
            If Me.PY.y IsNot Nothing Then
                Dim originalY0 As Double = Me.PY.y(0)
                If originalY0 <> 0 Then
                    GeometryHelpers.Array_AddVal(Me.PY.y, (-1 * originalY0))
                End If
            End If
        End Sub

        Public Sub ReverseY()
            If Me.PY.y IsNot Nothing Then
                GeometryHelpers.Array_Multiply(Me.PY.y, -1)
            End If
        End Sub

        Public Sub ReverseP()
            If Me.PY.y IsNot Nothing Then
                GeometryHelpers.Array_Multiply(Me.PY.P, -1)
            End If
        End Sub
        ''' <summary>
        ''' Tạo JSON data cho load test compact
        ''' </summary>
        ''' <param name="loadTest">LoadTest object</param>
        ''' <returns>Dictionary chứa JSON data cho load test</returns>
        Public Function GenerateLoadTestJSON(ByVal loadTest As LoadTest) As Dictionary(Of String, Object)
            ' Works on the loadTest argument. Any exception is caught and stored under "error", so
            ' the caller may receive a partly filled dictionary.
            Dim loadTestData As New Dictionary(Of String, Object)
            Try
                ' Thông tin cơ bản (mỗi đối tượng: name, date, operator, company)
                loadTestData.Add("name", loadTest.Name)
                loadTestData.Add("date", loadTest.MyDate.ToString("yyyy-MM-dd"))
                loadTestData.Add("operator", loadTest.MyOperator)
                loadTestData.Add("company", loadTest.MyCompany)

                ' Thông tin thử nghiệm
                loadTestData.Add("test_type", loadTest.LoadTestType)
                loadTestData.Add("test_type_code", GetLoadTestCode(loadTest.LoadTestType))
                loadTestData.Add("test_type_description", GetLoadTestDescription(loadTest.LoadTestType))
                loadTestData.Add("is_tension_test", loadTest.IsTensionTest)
                loadTestData.Add("is_lateral_load_test", loadTest.IsLateralLoadTest)
                ' The pile_id key is left out when PileID is empty or Nothing.
                If Not String.IsNullOrEmpty(loadTest.PileID) Then
                    loadTestData.Add("pile_id", loadTest.PileID)
                End If
                ' Dữ liệu đường cong
                If loadTest.PY.P IsNot Nothing AndAlso loadTest.PY.P.Length > 0 Then
                    ' Dữ liệu đường cong Load - Displacement
                    Dim dataPoints As New List(Of Dictionary(Of String, Double))
                    For i As Integer = 0 To loadTest.PY.P.GetUpperBound(0)
                        dataPoints.Add(New Dictionary(Of String, Double) From {
                            {"load", loadTest.PY.P(i)},
                            {"displacement", loadTest.PY.y(i)}
                        })
                    Next
                    loadTestData.Add("load_displacement_data", dataPoints)
                    ' Thống kê cơ bản
                    Dim statistics As New Dictionary(Of String, Double)
                    Dim maxLoad As Double = loadTest.PY.P.Max()
                    Dim maxDisplacement As Double = loadTest.PY.y.Max()
                    Dim minLoad As Double = loadTest.PY.P.Min()
                    Dim minDisplacement As Double = loadTest.PY.y.Min()
                    statistics.Add("max_load", maxLoad)
                    statistics.Add("max_displacement", maxDisplacement)

                    ' Displacement at max load
                    Dim maxLoadIndex As Integer = Array.IndexOf(loadTest.PY.P, maxLoad)
                    statistics.Add("displacement_at_max_load", loadTest.PY.y(maxLoadIndex))

                    ' Chỉ thêm min_load và min_displacement khi IsTensionTest = True và có giá trị tải trọng âm
                    If loadTest.IsTensionTest AndAlso minLoad < 0 Then
                        statistics.Add("min_load", minLoad)
                        statistics.Add("min_displacement", minDisplacement)
                    End If
                    ' Tính stiffness ban đầu (chỉ khi có đủ dữ liệu)
                    If loadTest.PY.P.Length >= 3 Then
                        Dim initialStiffness As Double
                        Dim numPoints As Integer = Math.Min(3, loadTest.PY.P.Length)
                        Dim loads As New List(Of Double)
                        Dim displacements As New List(Of Double)
                        For i As Integer = 0 To numPoints - 1
                            loads.Add(loadTest.PY.P(i))
                            displacements.Add(loadTest.PY.y(i))
                        Next
                        ' Tính linear regression
                        initialStiffness = CalculateInitialStiffness(loads.ToArray(), displacements.ToArray())
                        statistics.Add("initial_stiffness", initialStiffness)
                    End If

                    loadTestData.Add("statistics", statistics)
                End If
            Catch ex As Exception
                ' Nếu có lỗi, thêm thông tin lỗi vào JSON
                loadTestData.Add("error", "Error generating load test JSON: " & ex.Message)
            End Try
            Return loadTestData
        End Function
        ''' <summary>
        ''' Least-squares slope of load on displacement, in load per unit displacement. y={0,1,2},
        ''' P={0,10,20}: n=3, sumX=3, sumY=30, sumXY=50, sumXX=5, denominator 15-9=6, numerator
        ''' 150-90=60, slope 10. displacements must be at least as long as loads.
        ''' </summary>
        Public Function CalculateInitialStiffness(ByVal loads() As Double, ByVal displacements() As Double) As Double
            Dim n As Integer = loads.Length
            Dim sumX As Double = 0
            Dim sumY As Double = 0
            Dim sumXY As Double = 0
            Dim sumXX As Double = 0

            For i As Integer = 0 To n - 1
                sumX += displacements(i)
                sumY += loads(i)
                sumXY += displacements(i) * loads(i)
                sumXX += displacements(i) * displacements(i)
            Next

            Dim denominator As Double = n * sumXX - sumX * sumX
            ' The cutoff is absolute, so it depends on the unit of y: y={0,0.0001,0.0002} gives a
            ' denominator of 6e-8 and returns 0.
            If Math.Abs(denominator) < 0.0000001 Then Return 0

            Return (n * sumXY - sumX * sumY) / denominator
        End Function
        ''' <summary>
        ''' Trả giá trị Y max của đường cong, nếu không có hoặc bằng 0 thì trả về giá trị mặc định
        ''' </summary>
        ''' <param name="yDefault">Giá trị trả về nếu không có dữ liệu hoặc y max = 0</param>
        ''' <returns>|y max| nếu khác 0, ngược lại là yDefault</returns>
        Public Function ReturnMaxY(ByRef yDefault As Double) As Double
            If Me.PY.y Is Nothing OrElse Me.PY.y.GetUpperBound(0) < 0 Then
                Return yDefault
            Else
                Dim y0 As Double = GeometryHelpers.Array_FindMax(Me.PY.y)
                If y0 = 0 Then
                    Return yDefault
                Else
                    Return Math.Abs(y0)
                End If
            End If
        End Function

    End Class

End Module
