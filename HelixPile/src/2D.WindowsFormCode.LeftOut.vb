Partial Module CodeTables
    Partial Public Class PileModel
#Region "WINDOW"





        ' es la distancia a punta si se elimina la porcion oblicua inferior









        Public Const UNKPT As Integer = 7



        'When is FALSE this pile, dont have stiffness because is not on the "MAIN" pilegroup, but it have weight.



        Public Reference As String


        ''' <summary>
        ''' Free-text project fields. The constructor does not set them, so they stay Nothing until
        ''' a caller assigns them; readers should expect Nothing rather than an empty string.
        ''' </summary>
        Public Contractor As String
        Public Notes As String


#Region "NOMENCLATURES"
        ''' <summary>
        ''' Column positions used as named integer indices. Each value equals the number spelled in
        ''' its name. NUDO has the value 2, the same as ListTwo, OptionTwo and other constants
        ''' below, so several names can address the same position.
        ''' </summary>
        Public Const ColumnOne As Integer = 1
        Public Const NUDO As Integer = 2
        Public Const FourthColumn As Integer = 4
        Public Const SixthColumn As Integer = 6



        ''' <summary>
        ''' List-style index constants. They run 0 to 3 and then 8 to 13, with ColumnSix filling 6
        ''' and ColumnTwentyTwo added at 22. No names exist here for 4, 5 and 7.
        ''' </summary>
        Public Const ListZero As Integer = 0
        Public Const ListOne As Integer = 1
        Public Const ListTwo As Integer = 2
        Public Const ListThree As Integer = 3
        Public Const ColumnSix As Integer = 6
        Public Const ListEight As Integer = 8
        Public Const ListNine As Integer = 9
        Public Const ListTen As Integer = 10
        Public Const ListEleven As Integer = 11
        Public Const ListTwelve As Integer = 12
        Public Const ListThirteen As Integer = 13
        Public Const ColumnTwentyTwo As Integer = 22


        ''' <summary>
        ''' A second set of column indices whose values (0, 1, 3, 4, 5) repeat values already named
        ''' above. Changing one of these constants leaves the identically valued constants elsewhere
        ''' untouched.
        ''' </summary>
        Public Const ColumnZeroAlt As Integer = 0
        Public Const ColumnOneAlt As Integer = 1
        Public Const ColumnThreeAlt As Integer = 3
        Public Const SecondFour As Integer = 4
        Public Const SecondFive As Integer = 5


        Public Const IndexZero As Integer = 0
        Public Const IndexOne As Integer = 1


        ''' <summary>
        ''' Option values covering 0 to 17, with no names for 4, 5 and 9. They are plain Integer
        ''' constants, so nothing restricts a variable to this set.
        ''' </summary>
        Public Const OptionZero As Integer = 0
        Public Const OptionOne As Integer = 1
        Public Const OptionTwo As Integer = 2
        Public Const OptionThree As Integer = 3
        Public Const OptionSix As Integer = 6
        Public Const OptionSeven As Integer = 7
        Public Const OptionEight As Integer = 8
        Public Const OptionTen As Integer = 10
        Public Const OptionEleven As Integer = 11
        Public Const OptionTwelve As Integer = 12
        Public Const OptionThirteen As Integer = 13
        Public Const OptionFourteen As Integer = 14
        Public Const OptionFifteen As Integer = 15
        Public Const OptionSixteen As Integer = 16
        Public Const OptionSeventeen As Integer = 17


        ''' <summary>
        ''' Three state values: 0, 1 and 2.
        ''' </summary>
        Public Const StateZero As Integer = 0
        Public Const StateOne As Integer = 1
        Public Const StateTwo As Integer = 2


        ''' <summary>
        ''' Kind values start at 1, not 0, and run to 8 without a gap.
        ''' </summary>
        Public Const KindOne As Integer = 1
        Public Const KindTwo As Integer = 2
        Public Const KindThree As Integer = 3
        Public Const KindFour As Integer = 4
        Public Const KindFive As Integer = 5
        Public Const KindSix As Integer = 6
        Public Const KindSeven As Integer = 7
        Public Const KindEight As Integer = 8


        ''' <summary>
        ''' Group values 0 to 13, with no entry for 6.
        ''' </summary>
        Public Const GroupZero As Integer = 0
        Public Const GroupOne As Integer = 1
        Public Const GroupTwo As Integer = 2
        Public Const GroupThree As Integer = 3
        Public Const GroupFour As Integer = 4
        Public Const GroupFive As Integer = 5
        Public Const GroupSeven As Integer = 7
        Public Const GroupEight As Integer = 8
        Public Const GroupNine As Integer = 9
        Public Const GroupTen As Integer = 10
        Public Const GroupEleven As Integer = 11
        Public Const GroupTwelve As Integer = 12
        Public Const GroupThirteen As Integer = 13


        ''' <summary>
        ''' Item values form an unbroken run from 0 to 22, each equal to the number spelled in its
        ''' name.
        ''' </summary>
        Public Const ItemZero As Integer = 0
        Public Const ItemOne As Integer = 1
        Public Const ItemTwo As Integer = 2
        Public Const ItemThree As Integer = 3
        Public Const ItemFour As Integer = 4
        Public Const ItemFive As Integer = 5
        Public Const ItemSix As Integer = 6
        Public Const ItemSeven As Integer = 7
        Public Const ItemEight As Integer = 8
        Public Const ItemNine As Integer = 9
        Public Const ItemTen As Integer = 10
        Public Const ItemEleven As Integer = 11
        Public Const ItemTwelve As Integer = 12
        Public Const ItemThirteen As Integer = 13
        Public Const ItemFourteen As Integer = 14
        Public Const ItemFifteen As Integer = 15
        Public Const ItemSixteen As Integer = 16
        Public Const ItemSeventeen As Integer = 17
        Public Const ItemEighteen As Integer = 18
        Public Const ItemNineteen As Integer = 19
        Public Const ItemTwenty As Integer = 20
        Public Const ItemTwentyOne As Integer = 21
        Public Const ItemTwentyTwo As Integer = 22


        ''' <summary>
        ''' Short codes grouped by prefix: SH, SPC, SPO and T. Each group has its own NONE, OTHER
        ''' and UNK entries, so a None, Other or Unknown choice is told apart from the same choice
        ''' in another group only by its prefix.
        ''' </summary>
        Public Const ShoeDsCode As String = "SH DS"
        Public Const ShoeHppCode As String = "SH HPP"
        Public Const ShoeHptCode As String = "SH HPT"
        Public Const ShoeNoneCode As String = "SH NONE"
        Public Const ShoeOtherCode As String = "SH OTHER"
        Public Const ShoeUnknownCode As String = "SH UNK"
        Public Const SpcCpCode As String = "SPC CP"
        Public Const SpcCtdtCode As String = "SPC CTDT"
        Public Const SpcCttpCode As String = "SPC CTTP"
        Public Const SpcCttrCode As String = "SPC CTTR"
        Public Const SpcNoneCode As String = "SPC NONE"
        Public Const SpcOtherCode As String = "SPC OTHER"
        Public Const SpcRcCode As String = "SPC RC"
        Public Const SpcUnknownCode As String = "SPC UNK"
        Public Const SpoCsiCode As String = "SPO CSI"
        Public Const SpoCsoCode As String = "SPO CSO"
        Public Const SpoCsuCode As String = "SPO CSU"
        Public Const SpoNoneCode As String = "SPO NONE"
        Public Const SpoOtherCode As String = "SPO OTHER"
        Public Const SpoTwbCode As String = "SPO TWB"
        Public Const SpoUnknownCode As String = "SPO UNK"
        Public Const TipNoneCode As String = "T NONE"
        Public Const TipOtherCode As String = "T OTHER"
        Public Const TipPbCode As String = "T PB"
        Public Const TipPpCode As String = "T PP"
        Public Const TipUnknownCode As String = "T UNK"
        ''' <summary>
        ''' Display texts. None, Other and Unknown each appear under several names with identical
        ''' text. The shoe labels number five against six shoe codes, so labels cannot be matched to
        ''' codes by position alone.
        ''' </summary>
        Public Const DrivingShoeLabel As String = "Driving Shoe"
        Public Const HPileThickenedLabel As String = "H-Pile Thickened Section"
        Public Const ShoeNoneLabel As String = "None"
        Public Const ShoeOtherLabel As String = "Other"
        Public Const ShoeUnknownLabel As String = "Unknown"
        Public Const ClosurePlateLabel As String = "Closure Plate"
        Public Const DriveTiteBootLabel As String = "Drive-Tite Boot"
        Public Const ConicalToeLabel As String = "Conical Toe - Pointed"
        Public Const ConicalToeRoundedLabel As String = "Conical Toe - Rounded"
        Public Const OtherLabel As String = "Other"
        Public Const RockCrusherLabel As String = "Rock Crusher"
        Public Const UnknownLabel As String = "Unknown"
        Public Const CuttingShoeInsideFit As String = "Cutting Shoe - Inside Fit"
        Public Const CuttingShoeUnknown As String = "Cutting Shoe - Unknown"
        Public Const SpoNoneLabel As String = "None"
        Public Const SpoOtherLabel As String = "Other"
        Public Const ThickerWallLabel As String = "Thicker Wall Bottom Section"
        Public Const SpoUnknownLabel As String = "Unknown"
        Public Const TipNoneLabel As String = "None"
        Public Const TipOtherLabel As String = "Other"
        Public Const PileBootLabel As String = "Pile Boot"
        Public Const PilePointLabel As String = "Pile Point"
        Public Const TipUnknownLabel As String = "Unknown"
#End Region 'NOMENCLATURES
#End Region 'Window


        ''' <summary>
        ''' Gives every new model a usable starting state. Collections and the section object are
        ''' created so callers can add to them at once, and each coded choice starts from a fixed
        ''' constant.
        ''' </summary>
        Public Sub New()
            ' The general type starts at DefaultIndex, unlike the coded fields further down, which
            ' start at ColumnZero.
            GeneralType = DefaultIndex
            ' An empty list rather than Nothing, so loops over Sections on a new model run zero
            ' times instead of failing.
            Sections = New List(Of HelixPile.Lsection)
            ' Written as a Double literal with the R suffix so the field starts at exactly zero.
            LrcONLY = 0.0R
            ' Each model gets its own new HelixPlate2, so two models never start out sharing the
            ' same section object.
            Section = New HelixPlate2()
            PileTipPlugCondition = ColumnZero
            PileTypeDD = ColumnZero
            ' Fin arrangements start as an empty list, so a new model has no fins.
            MyFins = New List(Of PileFinModule.PileFinArrangement)
            ' From here on, every construction and drilling code is set to ColumnZero, giving all
            ' of them one common starting value.
            BottomCleanOutMethod = ColumnZero
            ConcretePlacementMethod = ColumnZero
            ConstructionCodeMethod = ColumnZero
            DeepFoundationTypeCode = ColumnZero
            DisplacementLocation = ColumnZero
            DriveSequenceCode = ColumnZero
            DriveSequence2Code = ColumnZero
            PileTipTreatment = ColumnZero
            DrillingFluid = ColumnZero
        End Sub 'NEW


    End Class
End Module
