' Holds the per-pile operations of the partial Helical_Pile class. It copies one support's
' settings into another and keeps three per-stage arrays (IsActive, IsPrestressed, Prestress) the
' same length as stages are added, deleted or copied. It places helix plates along the inclined
' shaft from a Helical_Anchor definition, and plate placement first allocates MyPlates through
' GeneratePlatePositioned. The remaining routines read the pile and a DesignSection to factor the
' pile self-weight, map the install method to an AASHTO index, intersect the pile axis with the
' ground surface and fill a per-stage summary table.
Imports HelixPile.HeightDependentSoils
Imports Elegant.Ui
Imports DevExpress.XtraPrinting.Shape.Native
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports HelixPile.ModMain
Partial Module MOD_Helical

    Partial Public Class Helical_Pile

        'Installation/Loading stages

        'Real Properties

        'Installation method (Reed Code, AASHTO, WSDOT, CFA)3.38
        'ID=0    Preboring
        'ID=1    Post Grout
        'ID=2    Driven
        'ID=3    CFA Grout

        Public Sub CopySupport(ByRef SP1 As Helical_Pile, ByRef SP2 As Helical_Pile, ByRef CheckMinN As Boolean, ByVal CopyStageStatus As Boolean)
            ' Copies geometry, shaft, install, protection and fin settings from SP1 into SP2,
            ' creating SP2 when it is Nothing; stage flags are copied only on request, and SP1
            ' itself may be modified.
            Dim I As Integer, nMin As Integer, nMax As Integer

            If SP2 Is Nothing Then SP2 = New Helical_Pile

            ' An empty name on the source is replaced by a single space before copying, so SP1 is
            ' changed as a side effect.
            If SP1.Name = "" Then SP1.Name = " "
            SP2.Name = SP1.Name
            SP2.Angle = SP1.Angle
            SP2.AnglePlan = SP1.AnglePlan
            SP2.AllowTension = SP1.AllowTension
            SP2.EA = SP1.EA
            SP2.EI = SP1.EI
            SP2.IncludeShaftFriction = SP1.IncludeShaftFriction
            SP2.ShaftIsGrouted = SP1.ShaftIsGrouted
            SP2.ShaftGroutDiameter = SP1.ShaftGroutDiameter

            SP2.ShaftGroutLimitLength = SP1.ShaftGroutLimitLength
            SP2.ShaftGrout_Offset = SP1.ShaftGrout_Offset

            SP2.Index = SP1.Index
            SP2.GeneralType = SP1.GeneralType
            ' The section list is cleared and rebuilt with new Lsection objects, so SP2 gets its
            ' own section objects rather than SP1's, with each field copied one by one.
            SP2.Li.Clear()

            For I = 1 To SP1.Li.Count
                SP2.Li.Add(New Lsection(3, 0))
                SP2.Li(I - 1).Li = SP1.Li(I - 1).Li
                SP2.Li(I - 1).Lf = SP1.Li(I - 1).Lf
                SP2.Li(I - 1).dL = SP1.Li(I - 1).dL
                SP2.Li(I - 1).NonHelicalIndex = SP1.Li(I - 1).NonHelicalIndex
                SP2.Li(I - 1).IsTampered = SP1.Li(I - 1).IsTampered
                SP2.Li(I - 1).PreviousSection = SP1.Li(I - 1).PreviousSection
            Next I

            SP2.Index = SP1.Index
            SP2.IsPile = SP1.IsPile
            SP2.IsPermanent = SP1.IsPermanent
            SP2.Lfix = SP1.Lfix
            SP2.Lfree = SP1.Lfree
            SP2.LuH = SP1.LuH
            SP2.LuV = SP1.LuV
            SP2.Lexternal = SP1.Lexternal
            SP2.LrcONLY = SP1.LrcONLY
            SP2.S = SP1.S
            SP2.Type = SP1.Type
            SP2.PileInstallMethod = SP1.PileInstallMethod
            SP2.PrecastTypeDriven = SP1.PrecastTypeDriven
            SP2.UseCustomUnbraced = SP1.UseCustomUnbraced         '3.2
            SP2.UnbracedMainShaftDoNotUse = SP1.UnbracedMainShaftDoNotUse '3.21
            SP2.kUnbraced = SP1.kUnbraced                         '3.2
            SP2.X = SP1.X
            SP2.Z = SP1.Z
            SP2.Y = SP1.Y
            SP2.Rfix = SP1.Rfix
            SP2.UseProtection = SP1.UseProtection                 '3.1
            SP2.ProtectionType = SP1.ProtectionType               '3.1
            SP2.Tgalvanize = SP1.Tgalvanize                       '3.1

            Try  'Stage setup
                ' nMax is SP1's last stage index. With CheckMinN, SP2 keeps any extra stages it
                ' already has: if SP1 has upper bound 2 and SP2 has 4, nMin is 4 and SP2 keeps
                ' stages 3 and 4. If SP2.IsActive is Nothing, GetUpperBound throws, the inner
                ' Catch swallows it and nMin stays nMax. If SP1.IsActive is Nothing, the outer
                ' Catch skips all stage handling.
                nMax = SP1.IsActive.GetUpperBound(0)
                nMin = nMax
                Try
                    If CheckMinN Then nMin = Math.Max(SP2.IsActive.GetUpperBound(0), nMax)
                Catch ex As Exception

                End Try
                ReDim Preserve SP2.IsActive(nMin)
                ' IsPrestressed is reallocated with Preserve, like the other stage arrays. It
                ' only takes SP1's flags when CopyStageStatus is True; otherwise SP2's own
                ' prestress flags are kept.
                ReDim Preserve SP2.IsPrestressed(nMin)
                ReDim Preserve SP2.Prestress(nMin)

                ' SP1's prestress arrays are resized to IsActive's length, so the copy loop can
                ' read indices up to nMax in all three arrays without going out of range.
                ReDim Preserve SP1.IsActive(nMax)
                ReDim Preserve SP1.IsPrestressed(nMax)
                ReDim Preserve SP1.Prestress(nMax)

                ' Without CopyStageStatus, SP2's existing stage values stay as they are, and slots
                ' added by ReDim start as False or 0.
                If CopyStageStatus Then
                    For I = 0 To nMax
                        SP2.IsActive(I) = SP1.IsActive(I)
                        SP2.IsPrestressed(I) = SP1.IsPrestressed(I)
                        SP2.Prestress(I) = SP1.Prestress(I)
                    Next I
                End If
            Catch ex As Exception

            End Try

            SP2.PileInstallMethod = SP1.PileInstallMethod
            SP2.PrecastTypeDriven = SP1.PrecastTypeDriven
            SP2.PileDriveConditions = SP1.PileDriveConditions
            SP2.PileTipPlugCondition = SP1.PileTipPlugCondition
            SP2.UseBelledCaisson = SP1.UseBelledCaisson
            SP2.BelledDiam = SP1.BelledDiam
            SP2.BelledHeight = SP1.BelledHeight
            SP2.BelledTbase = SP1.BelledTbase
            SP2.IsNotRedundant = SP1.IsNotRedundant
            SP2.BottomCleanOutMethod = SP1.BottomCleanOutMethod
            SP2.ConcretePlacementMethod = SP1.ConcretePlacementMethod
            SP2.ConstructionCodeMethod = SP1.ConstructionCodeMethod
            SP2.DeepFoundationTypeCode = SP1.DeepFoundationTypeCode
            SP2.DisplacementLocation = SP1.DisplacementLocation
            SP2.DriveSequenceCode = SP1.DriveSequenceCode
            SP2.DriveSequence2Code = SP1.DriveSequence2Code
            SP2.PileTipTreatment = SP1.PileTipTreatment
            ' Fins are duplicated through CloneList rather than assigned, so SP2 receives a list
            ' built by CloneList instead of SP1's list object.
            SP2.MyFins = PileFinModule.PileFinArrangement.CloneList(SP1.MyFins)
        End Sub

        ''' <summary>
        ''' Grows the three stage arrays so that MyN becomes the last index. The new stage inherits
        ''' its active flag from the previous stage and starts with no prestress. For MyN = 3, the
        ''' arrays get upper bound 3 and IsActive(3) takes IsActive(2). For MyN = 0, M is clamped to
        ''' 0 and the stage copies itself.
        ''' </summary>
        Public Sub AddStage(ByVal MyN As Integer)
            Dim M As Integer

            M = Math.Max(0, MyN - 1)
            'Helical Stage
            ReDim Preserve IsActive(MyN)
            ReDim Preserve IsPrestressed(MyN)
            ReDim Preserve Prestress(MyN)
            IsActive(MyN) = IsActive(M)
            IsPrestressed(MyN) = False
            Prestress(MyN) = 0
        End Sub

        ''' <summary>
        ''' Removes stage MyN, where nST is the current last index. Later entries shift down by one,
        ''' then all three arrays are trimmed. With nST = 4 and MyN = 1, entries 2, 3 and 4 move to
        ''' 1, 2 and 3 and the upper bound becomes 3. When MyN is at or past nST, only the last
        ''' entry is dropped.
        ''' </summary>
        Public Sub DeleteStage(ByVal MyN As Integer, ByVal nST As Integer)
            Dim I As Integer, K As Integer

            If MyN < nST Then
                For I = MyN To nST - 1
                    K = I + 1
                    Prestress(I) = Prestress(K)
                    IsPrestressed(I) = IsPrestressed(K)
                    IsActive(I) = IsActive(K)
                Next I
                K = nST - 1
                ReDim Preserve IsActive(K)
                ReDim Preserve IsPrestressed(K)
                ReDim Preserve Prestress(K)
            Else
                K = nST - 1
                ReDim Preserve IsActive(K)
                ReDim Preserve IsPrestressed(K)
                ReDim Preserve Prestress(K)
            End If
        End Sub

        Public Sub CopyStage(ByVal MyN1 As Integer, ByVal MyN2 As Integer)
            ' Copies stage MyN1's flags and prestress into MyN2. With On Error Resume Next, an
            ' index out of range skips only the failing assignment and the remaining lines still
            ' run.
            On Error Resume Next
            Dim M As Integer, K As Integer

            'Copy Stage MyN1 into MyN2

            M = MyN1
            K = MyN2
            IsActive(K) = IsActive(M)
            IsPrestressed(K) = IsPrestressed(M)
            Prestress(K) = Prestress(M)
        End Sub

        ''' <summary>
        ''' Picks the anchor definition by Me.Index, clamped to the last anchor: Index 7 with upper
        ''' bound 4 uses anchor 4. Lfix is then raised to at least that anchor's minimum fixed
        ''' length, plates are allocated, and for GeneralType 1 they are positioned.
        ''' </summary>
        Public Sub GeneratePlatePositions(ByVal OptIncludeExternalRC As Boolean)
            Dim k As Integer, bf As Double
            k = Me.Index
            k = Math.Min(k, ModMain.HelicalAnchors.GetUpperBound(0))

            bf = ModMain.HelicalAnchors(k).Return_MinFixedLength
            Lfix = Math.Max(Lfix, bf)

            GeneratePlatePositioned(ModMain.HelicalAnchors(k), OptIncludeExternalRC)

            If GeneralType = 1 Then
                GeneratePlatePositions(ModMain.HelicalAnchors(k), OptIncludeExternalRC) '    3.6  1/14/2016
            End If
        End Sub

        Public Sub GeneratePlatePositions(ByRef H As Helical_Anchor, ByVal OptIncludeExternalRC As Boolean)
            '3.6 1/14/2016
            Dim X0 As Double, Z0 As Double, X1 As Double, Z1 As Double, XT As Double, ZT As Double, m As Double
            Dim I As Integer, J As Integer, N As Integer, S As Double, ed As Integer

            ' m is the pile inclination in radians. XT, the cosine of the plan angle, projects
            ' each axial distance onto the X direction, while Z uses sin(m) directly.
            m = Me.Angle * System.Math.PI / 180.0F
            XT = Math.Cos(GeometryHelpers.ToRadians(AnglePlan))

            ' With individually defined plates, Nhelix on the ByRef anchor is overwritten with the
            ' plate count, so the caller's anchor is changed.
            If H.UseDifferentPlates Then H.Nhelix = H.MyPlates.Count
            If MyPlates Is Nothing Then GeneratePlatePositioned(H, OptIncludeExternalRC)

            ' ed is 1 only when the option is requested and the anchor has an external RC. It
            ' accounts for the extra virtual plate in the expected array size, and MyPlates is
            ' reallocated whenever its upper bound differs.
            ed = 0
            If OptIncludeExternalRC And H.HasExternalRC Then ed = 1
            If MyPlates.GetUpperBound(0) <> H.Nhelix + ed Then GeneratePlatePositioned(H, OptIncludeExternalRC) ' 3.0 1/20/2015

            ' (X0, Z0) lies Lfix + Lfree back along the pile axis from (X, Z), and plates are
            ' placed forward from this point. The first plate sits InitialOffset along the axis
            ' from it.
            X0 = Me.X - (Me.Lfix + Me.Lfree) * Math.Cos(m) * XT
            Z0 = Me.Z - (Me.Lfix + Me.Lfree) * Math.Sin(m)
            X1 = X0 + H.InitialOffset * Math.Cos(m) * XT
            Z1 = Z0 + H.InitialOffset * Math.Sin(m)
            ' Spacing defaults to the first plate definition; the uniform branch uses this value
            ' for every gap.
            S = H.MyPlates(0).S

            With H
                For I = 1 To .Nhelix
                    If I >= 1 Then
                        ' Individually defined plates take their own size and accumulate their own
                        ' spacing from the previous plate. With InitialOffset 1 and S values of 3
                        ' and 4 for the second and third definitions, plates sit at axial
                        ' distances 1, 4 and 8 from X0.
                        If .UseDifferentPlates Then  '3.7
                            J = I - 1
                            MyPlates(J).Shape = .PlateShape
                            S = H.MyPlates(J).S
                            If I > 1 Then
                                X1 += S * Math.Cos(m) * XT
                                Z1 += S * Math.Sin(m)
                            End If
                            MyPlates(I - 1).D = H.MyPlates(J).Dh
                            MyPlates(I - 1).Pitch = H.MyPlates(J).Pitch
                            MyPlates(I - 1).T = H.MyPlates(J).Th
                            MyPlates(I - 1).B = H.MyPlates(J).B
                            MyPlates(I - 1).Bext = H.MyPlates(J).Bext
                        Else
                            MyPlates(I - 1).Shape = .PlateShape '3.7
                            ' For uniform plates each position is computed directly as
                            ' InitialOffset + S·(I−1), so with InitialOffset 1 and S 3 the plates
                            ' sit at 1, 4 and 7. Size, pitch and thickness all come from the first
                            ' definition.
                            X1 = X0 + (S * (I - 1) + H.InitialOffset) * Math.Cos(m) * XT '10/3/2015
                            Z1 = Z0 + (S * (I - 1) + H.InitialOffset) * Math.Sin(m)
                            MyPlates(I - 1).D = H.MyPlates(0).Dh
                            MyPlates(I - 1).Pitch = H.MyPlates(0).Pitch
                            MyPlates(I - 1).T = H.MyPlates(0).Th
                            MyPlates(I - 1).B = H.MyPlates(J).B
                            MyPlates(I - 1).Bext = H.MyPlates(J).Bext
                        End If
                    End If
                    MyPlates(I - 1).X = X1
                    MyPlates(I - 1).Z = Z1
                Next I

                ' The external RC becomes a virtual plate at index Nhelix. It is placed Lexternal
                ' back from (X, Z), sized from RC.Height, has zero pitch and a token thickness of
                ' 0.001, and is flagged IsVirtualPlate so it can be told apart from real helices.
                If H.HasExternalRC And OptIncludeExternalRC Then
                    I = H.Nhelix + 1
                    MyPlates(I - 1).Shape = 0
                    X1 = Me.X - Me.Lexternal * Math.Cos(m) * XT
                    Z1 = Me.Z - Me.Lexternal * Math.Sin(m)
                    MyPlates(I - 1).D = H.RC.Height
                    MyPlates(I - 1).Pitch = 0.0#
                    MyPlates(I - 1).T = 0.001
                    MyPlates(I - 1).B = H.RC.Height
                    MyPlates(I - 1).Bext = H.RC.Height
                    MyPlates(I - 1).X = X1
                    MyPlates(I - 1).Z = Z1
                    MyPlates(I - 1).IsVirtualPlate = True
                End If
            End With
        End Sub

        ''' <summary>
        ''' Allocates fresh, unpositioned plate objects: Nhelix of them, plus one when the external
        ''' RC is included. Any pile whose GeneralType is not 1 has MyPlates set to Nothing, so
        ''' callers must not assume the array exists.
        ''' </summary>
        Public Sub GeneratePlatePositioned(ByRef HP As Helical_Anchor, ByVal OptIncludeExternalRC As Boolean)
            Dim I As Integer, N As Integer, NS As Integer
            N = HP.Nhelix - 1
            If Me.IsActive IsNot Nothing Then NS = Me.IsActive.GetUpperBound(0)

            If Me.GeneralType = 1 Then
                '3.21 7/13/2015 adding external plate
                If OptIncludeExternalRC AndAlso HP.HasExternalRC Then
                    N += 1
                End If
                ReDim MyPlates(N)
                For I = 0 To N
                    MyPlates(I) = New HelicPlatePositioned
                Next I
            Else
                MyPlates = Nothing
            End If
        End Sub


        ''' <summary>
        ''' Shifts only the reference point in X and Z. Y and the stored plate positions are left
        ''' unchanged until GeneratePlatePositions runs again.
        ''' </summary>
        Public Sub Move(ByVal DX As Double, ByVal DZ As Double)
            Me.X += DX
            Me.Z += DZ
        End Sub

        ''' <summary>
        ''' Builds a temporary SoilCodeSet from the design section's user code for stage MyN and
        ''' delegates to the full overload. The Double result comes back boxed as Object.
        ''' </summary>
        Public Function Return_DesignPileWeight(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef LOADTYPE As Integer, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef FS_SHAFT As Double) As Object
            Dim TMPCODE As New SoilCodeDefaults.SoilCodeSet, TC As Integer
            'Created to generate FIGs ONLY, not for Design
            TMPCODE.ResetCases(0)
            TC = DS.Return_UserCodeIndex()
            DS.Return_TempUserCode(MyN, TC, TMPCODE)
            Return Return_DesignPileWeight(MyN, DS, LOADTYPE, MyXL, FS_SHAFT, TMPCODE)
        End Function
        ''' <summary>
        ''' Returns PileWeight times a load factor. FS_SHAFT is used unless the stage uses soil
        ''' codes: then compression uses F_LP and tension uses F_LPfavor, and IsActive6 replaces
        ''' them with the dead-load max and min. A non-negative LOADTYPE selects the compression
        ''' factor, otherwise the tension one. For weight 10 with F_LP 1.25 and F_LPfavor 0.9, this
        ''' gives 12.5 and 9. Each step is also written to MyXL, rounded to RoundF.
        ''' </summary>
        Public Function Return_DesignPileWeight(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef LOADTYPE As Integer, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef FS_SHAFT As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim DESQ As Double
            Return_DesignPileWeight = Me.PileWeight
            DESQ = FS_SHAFT
            Dim FQ_SHAFT_COMP = FS_SHAFT '4.01.20
            Dim FQ_SHAFT_TENS = FS_SHAFT '4.01.20

            With DS.Stages(MyN)
                If .SoilCode_Use Or .UseMultipleCodes Then
                    DESQ = tempUserCode.Cases(0).F_LP
                    FQ_SHAFT_COMP = tempUserCode.Cases(0).F_LP
                    FQ_SHAFT_TENS = tempUserCode.Cases(0).F_LPfavor

                    If tempUserCode.IsActive6 Then
                        DESQ = tempUserCode.Cases(0).FS_DeadLoad.ValMax
                        FQ_SHAFT_COMP = DESQ
                        FQ_SHAFT_TENS = tempUserCode.Cases(0).FS_DeadLoad.ValMin
                    End If
                End If
            End With


            MyXL.Add_SimpleEqual("PILE", "WEIGHT", Math.Round(Me.PileWeight, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)

            If (LOADTYPE >= 0) Then
                Return_DesignPileWeight *= DESQ
                MyXL.Add_TwoParameterMultiply("F", "PILE.WEIGHT.DES.COMP", "PILE", "WEIGHT", "FS", "DL.COMP", Math.Round(Return_DesignPileWeight, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)
            Else
                Return_DesignPileWeight *= FQ_SHAFT_TENS '4.01.20
                MyXL.Add_TwoParameterMultiply("F", "PILE.WEIGHT.DES.TENS", "PILE", "WEIGHT", "FS", "DL.TENSION", Math.Round(Return_DesignPileWeight, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)
            End If
        End Function

        Public Function ReturnAASHTOpileType() As Integer
            'UP TO THIS POINT (apr 17, 2014) PileInstallMethod contains the correct numbers
            'Below are new definitions

            'Protoy codes
            ' ProtoSoilCodeNumber = 1     'CFA pile
            ' ProtoSoilCodeNumber = 2     'Micropiles
            ' ProtoSoilCodeNumber = 3     'Driven piles
            ' ProtoSoilCodeNumber = 4     'Post Grouted Helical
            ' ProtoSoilCodeNumber = 5     'Split Shaft Piles
            ' ProtoSoilCodeNumber = 6     'K-Alternative procedure (KAS)

            'Kiss Pile Def
            'ID=-1   'Unknown Pile Type
            'ID=0    'Preboring
            'ID=1    'Post Grouted Pile
            'ID=2    'Driven Plugged
            'ID=3    'CFA Grout
            'ID=4    'Driven Pile Open End
            'ID=5    'Preboring grouted
            'ID=6    'Driven ODEX

            'AASHSTO DEF (for CSN inputs)
            'Index=0    Preboring pile not grouted
            'Index=1    Preboring pile grouted 'PROTOCODE sees it as a 3 :(
            'Index=2    Driven Piles
            'Index=3    Post-Groted Piles

            ReturnAASHTOpileType = 1

            ' Install method 2 maps to 0 and 4 maps to 2. Methods 1, 3, 5, 6 and −1, and any value
            ' not listed such as 0, keep the default of 1.
            Select Case Me.PileInstallMethod
                Case 2 'ID=0    Preboring
                    ReturnAASHTOpileType = 0    '     AASHTO 0
                Case 1, 3, 5, 6          ' ID=1     'Post Grouted Pile, 3=CFA, 5=Preboring; 6=DrivenODEX, ID=3
                    ReturnAASHTOpileType = 1    '     AASHTO 1
                Case -1   ' ID=-1   'Unknown Pile Type
                    ReturnAASHTOpileType = 1    '     AASHTO 1
                Case 4   ' ID=2    'Driven Plug
                    ReturnAASHTOpileType = 2    '     AASHTO 2
            End Select
        End Function

        ''' <summary>
        ''' Finds where the pile axis through (X, Z) meets the stage's ground surface. When
        ''' cos(Angle) rounds to 0 at three decimals (for example 89.99°, where it is about
        ''' 0.00017), the pile is treated as vertical. The surface is then sampled at the pile's X,
        ''' which avoids the huge tangent the sloped-line branch would produce.
        ''' </summary>
        Public Function PileSurfaceIntersect(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As Point
            Dim XG As Double, YG As Double
            Dim XS As Double, YS As Double
            'From Rigid pile curve, find the intersection with the ground surface

            If Math.Round(Math.Cos(Me.Angle * System.Math.PI / 180.0F), 3) = 0 Then
                PileSurfaceIntersect.X = Me.X
                PileSurfaceIntersect.Y = ModMain.Y_SurfaceGeneral(MyN, PileSurfaceIntersect.X, DS)
            Else
                XG = Math.Tan(Me.Angle * System.Math.PI / 180.0F)
                ModMain.Find_Line_StageIntersection(True, Me.X, Me.Z, XG, DS.Stages(MyN), PileSurfaceIntersect.X, PileSurfaceIntersect.Y)
            End If
        End Function

        ''' <summary>
        ''' Sends helical anchors to the helical table and all others to the non-helical table.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStages(ByRef S As String(,), ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            If DS.Anchors3(iH).IsHelical Then
                GenerateSummaryTableAllStagesHEL(S, DS, iH)
            Else
                GenerateSummaryTableAllStagesNH(S, DS, iH)
            End If
        End Sub

        ''' <summary>
        ''' Fills a string table with parameters as rows (label columns 0 to 2) and stages as
        ''' columns from 3 onward. For three stages, NT is 2 and S becomes (9, 5), or (13, 5) when
        ''' settlement rows are added.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesHEL(ByRef S As String(,), ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            Dim I As Integer, J As Integer, jMax As Integer, II As Integer
            Dim AddUltimateGEO_Res As Boolean, NT As Integer, nT0 As Integer

            NT = Me.IsActive.GetUpperBound(0)

            'Check for ultimate and designed cases
            'create a single ultimate soil type column for all stages
            Dim NST As Integer
            ' The four settlement rows are added only if some stage's PYcriteria has PallGEO > 0;
            ' nT0 = 4 then enlarges the row dimension. Stage count here comes from the anchor's
            ' own pile, while the columns use this pile's IsActive.
            If DS.Anchors3(iH).MyRes.PYcriteria IsNot Nothing Then
                NST = DS.Anchors3(iH).MyPile.IsActive.GetUpperBound(0)
                For I = 0 To NST
                    If DS.Anchors3(iH).MyRes.PYcriteria(I).PallGEO > 0 Then
                        AddUltimateGEO_Res = True
                        nT0 = 4
                        Exit For
                    End If
                Next I
            End If

            ReDim S(9 + nT0, NT + 3)
            S(0, 0) = "Parameter" : S(0, 1) = "  " : S(0, 2) = "Stage"
            I = 1 : S(I, 0) = "Factored" : S(I, 1) = "Load" : S(I, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 2 : S(I, 0) = "Factored" : S(I, 1) = "Load" : S(I, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            I = 3 : S(I, 0) = "Capacity" : S(I, 1) = "GEO." : S(I, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 4 : S(I, 0) = "Capacity" : S(I, 1) = "GEO." : S(I, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 5 : S(I, 0) = "Capacity" : S(I, 1) = "Struct." : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 6 : S(I, 0) = "Comp." : S(I, 1) = "Cylinder" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 7 : S(I, 0) = "Comp." : S(I, 1) = "Plate" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 8 : S(I, 0) = "Tension" : S(I, 1) = "Cylinder" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            I = 9 : S(I, 0) = "Tension" : S(I, 1) = "Plate" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            'this worked out best for spreadsheets
            If AddUltimateGEO_Res Then
                I = 10 : S(I, 0) = "Settlement based" : S(I, 1) = "GEO.Ult" : S(I, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
                I = 11 : S(I, 0) = "Settlement at" : S(I, 1) = "GEO.ult y" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
                I = 12 : S(I, 0) = "Settlement based" : S(I, 1) = "GEO.Des" : S(I, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
                I = 13 : S(I, 0) = "Settlement at" : S(I, 1) = "GEO.Des y" : S(I, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
            End If

            For I = 0 To NT
                II = I + 3
                S(0, II) = DS.Stages(I).Name
                ' Compression is the positive part of the primary axial load, and tension is the
                ' magnitude of the negative secondary load: −25 becomes 25 and +10 becomes 0.
                ' Rounded numbers are stored in the String array through implicit conversion.
                J = 1 : S(J, II) = Math.Round(Math.Max(DS.Anchors3(iH).MyLoads.AxialPrimary(I), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 2 : S(J, II) = Math.Round(Math.Abs(Math.Min(DS.Anchors3(iH).MyLoads.AxialSecondary(I), 0)), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 3 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PallGEO(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 4 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PallGEOtension(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 5 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PallSTR(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 6 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.FXcylinderMethod(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 7 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.FXindividualPlate(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 8 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.FXcylinderMethod_Tension(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                J = 9 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.FXindividualPlateTension(I), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                ' Settlement rows are filled only for stages with PultGEO > 0, so other stage
                ' columns leave those cells Nothing. Displacements are rounded with RoundDX rather
                ' than RoundF.
                If AddUltimateGEO_Res AndAlso DS.Anchors3(iH).MyRes.PYcriteria(I).PultGEO > 0 Then
                    J = 10 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(I).PultGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    J = 11 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(I).yUltGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    J = 12 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(I).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    J = 13 : S(J, II) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(I).yALLGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                End If
            Next I
        End Sub

        ''' <summary>
        ''' Sends helical anchors to the helical ultimate table and all others to the non-helical
        ''' ultimate table.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesUltimate(ByRef S As String(,), ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            If DS.Anchors3(iH).IsHelical Then
                GenerateSummaryTableAllStagesHELUltimate(S, DS, iH)
            Else
                GenerateSummaryTableAllStagesNHUltimate(S, DS, iH)
            End If
        End Sub

    End Class

End Module
