' Shows a modal grid of soil layers in which only the description column can be edited, grading
' each description as the user types and handing the edited texts back through public lists. The
' constructor copies the layers, fills the grid, and blocks in ShowDialog until OK or Cancel hides
' the form; the caller then reads GetVals, newDescriptions and SoilNames. Grading and comparison
' both draw on the shared term lists. DescriptionChecker turns weighted match counts into one
' score for a single text, while DescriptionCheckerFor2Soils and its tier helpers score the terms
' two texts share, with penalties for conflicting pairs. The remaining shared functions return the
' first matching entry of a fixed list found in a text.
Imports System.Text.RegularExpressions

Public Class FRM_Complete_Soil_Description
    ''' <summary>
    ''' Set to True only by the OK button; Cancel or closing the window leaves it False, so callers
    ''' should check it before taking newDescriptions.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Working copy filled by CopyArray in the constructor; the grid rows are built from it in the
    ''' same order, so row i shows soilLayers(i).
    ''' </summary>
    Dim soilLayers As List(Of EarthPressure.SoilLayer2)
    ''' <summary>
    ''' Holds the same List object the caller passed as codes, not a copy, so every code appended in
    ''' populategrid or written in EditBox_TextChanged is visible to the caller. Row i lines up with
    ''' entry i only if that list was empty on entry, because populategrid appends rather than
    ''' overwrites.
    ''' </summary>
    Dim validationResults As List(Of Integer)
    ''' <summary>
    ''' The grid's editing TextBox while a description cell is being edited, Nothing otherwise. It
    ''' is wired to EditBox_TextChanged by AddHandler rather than a Handles clause, so each attach
    ''' must be matched by a detach or the handler runs more than once per keystroke.
    ''' </summary>
    Private WithEvents EditBox As TextBox
    ''' <summary>
    ''' Новые описания
    ''' </summary>
    Public newDescriptions As New List(Of String)
    ''' <summary>
    ''' Новые наименования ИГЭ
    ''' </summary>
    Public SoilNames As New List(Of String)

    ''' <summary>
    ''' Tier lists of terms used by DescriptionChecker and DescriptionCheckerFor2Soils, each tier
    ''' with its own weight there; this first tier weighs 4 per matched term in DescriptionChecker.
    ''' Entries are matched as lowercase substrings, so an entry counts at most once per text
    ''' however often it appears, while an entry listed twice in a tier is counted twice.
    ''' </summary>
    Private Shared TierTerms01 As New List(Of String) From {
        TextDecoder.Decode("", 58600), TextDecoder.Decode("", 60767), TextDecoder.Decode("", 57871), TextDecoder.Decode("", 59475),
        TextDecoder.Decode("", 59399), TextDecoder.Decode("", 62119), TextDecoder.Decode("", 61779), TextDecoder.Decode("", 57693),
        TextDecoder.Decode("", 59553), TextDecoder.Decode("", 59006), TextDecoder.Decode("", 60782), TextDecoder.Decode("", 62801),
        TextDecoder.Decode("", 57450), TextDecoder.Decode("", 63541), TextDecoder.Decode("", 60440), TextDecoder.Decode("", 57444),
        TextDecoder.Decode("", 62499), TextDecoder.Decode("", 62869), TextDecoder.Decode("", 57451), TextDecoder.Decode("", 59609),
        TextDecoder.Decode("", 58172), TextDecoder.Decode("", 58552), TextDecoder.Decode("", 62557), TextDecoder.Decode("", 57892),
        TextDecoder.Decode("", 57611), TextDecoder.Decode("", 60027), TextDecoder.Decode("", 58616), TextDecoder.Decode("", 61039),
        TextDecoder.Decode("", 61251), TextDecoder.Decode("", 60958), TextDecoder.Decode("", 57841), TextDecoder.Decode("", 60958),
        TextDecoder.Decode("", 63326), TextDecoder.Decode("", 60766), TextDecoder.Decode("", 59816), TextDecoder.Decode("", 57369),
        TextDecoder.Decode("", 57993), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 58908), TextDecoder.Decode("", 61362),
        TextDecoder.Decode("", 62247), TextDecoder.Decode("", 63124), TextDecoder.Decode("", 61160), TextDecoder.Decode("", 62847),
        TextDecoder.Decode("", 58753), TextDecoder.Decode("", 61318)}

    ''' <summary>
    ''' Second tier, weighted 3 per matched term in DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms02 As New List(Of String) From {
        TextDecoder.Decode("", 58903), TextDecoder.Decode("", 59430), TextDecoder.Decode("", 61258), TextDecoder.Decode("", 62599),
        TextDecoder.Decode("", 59902), TextDecoder.Decode("", 63353), TextDecoder.Decode("", 59336), TextDecoder.Decode("", 63156),
        TextDecoder.Decode("", 60421), TextDecoder.Decode("", 63134), TextDecoder.Decode("", 60911), TextDecoder.Decode("", 59706),
        TextDecoder.Decode("", 59319), TextDecoder.Decode("", 57353), TextDecoder.Decode("", 60437), TextDecoder.Decode("", 58873),
        TextDecoder.Decode("", 63646), TextDecoder.Decode("", 61555), TextDecoder.Decode("", 62861), TextDecoder.Decode("", 60805),
        TextDecoder.Decode("", 57979), TextDecoder.Decode("", 63640), TextDecoder.Decode("", 60660), TextDecoder.Decode("", 61585),
        TextDecoder.Decode("", 59767), TextDecoder.Decode("", 61417), TextDecoder.Decode("", 60622), TextDecoder.Decode("", 58804),
        TextDecoder.Decode("", 60579), TextDecoder.Decode("", 62862), TextDecoder.Decode("", 61063), TextDecoder.Decode("", 58469)}

    ''' <summary>
    ''' Third tier; DescriptionCheckerFor2Soils runs it through CalculateTierSimilarityWithConflict,
    ''' so comparing two texts on this tier also applies the conflict-pair penalties.
    ''' </summary>
    Private Shared TierTerms03 As New List(Of String) From {
        TextDecoder.Decode("", 57625), TextDecoder.Decode("", 62856), TextDecoder.Decode("", 59297), TextDecoder.Decode("", 59232),
        TextDecoder.Decode("", 58654), TextDecoder.Decode("", 61523), TextDecoder.Decode("", 58593), TextDecoder.Decode("", 63482),
        TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58157), TextDecoder.Decode("", 60979), TextDecoder.Decode("", 58917),
        TextDecoder.Decode("", 60507), TextDecoder.Decode("", 61156), TextDecoder.Decode("", 60817), TextDecoder.Decode("", 62041),
        TextDecoder.Decode("", 60599), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 59017), TextDecoder.Decode("", 61483),
        TextDecoder.Decode("", 63648), TextDecoder.Decode("", 58405), TextDecoder.Decode("", 63140), TextDecoder.Decode("", 62111),
        TextDecoder.Decode("", 61464), TextDecoder.Decode("", 63612), TextDecoder.Decode("", 57457), TextDecoder.Decode("", 60950),
        TextDecoder.Decode("", 62390), TextDecoder.Decode("", 61894), TextDecoder.Decode("", 58778), TextDecoder.Decode("", 57777),
        TextDecoder.Decode("", 59290), TextDecoder.Decode("", 60187), TextDecoder.Decode("", 60439), TextDecoder.Decode("", 63465),
        TextDecoder.Decode("", 59128), TextDecoder.Decode("", 58430), TextDecoder.Decode("", 62423), TextDecoder.Decode("", 58074),
        TextDecoder.Decode("", 58635), TextDecoder.Decode("", 58866), TextDecoder.Decode("", 60952), TextDecoder.Decode("", 59539),
        TextDecoder.Decode("", 63061), TextDecoder.Decode("", 62456), TextDecoder.Decode("", 58053), TextDecoder.Decode("", 63158),
        TextDecoder.Decode("", 62243), TextDecoder.Decode("", 60061), TextDecoder.Decode("", 63558), TextDecoder.Decode("", 63404)}

    ''' <summary>
    ''' Fourth tier, the one matched through a delimited regex pattern in both
    ''' CountMatchesWithBoundary and CalculateTierSimilarityWithBoundary instead of plain substring
    ''' search; weighted 3 in DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms04 As New List(Of String) From {
        TextDecoder.Decode("", 62147), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 62534), TextDecoder.Decode("", 59540),
        TextDecoder.Decode("", 59921), TextDecoder.Decode("", 60964), TextDecoder.Decode("", 63114), TextDecoder.Decode("", 63251),
        TextDecoder.Decode("", 62811), TextDecoder.Decode("", 57451), TextDecoder.Decode("", 57694), TextDecoder.Decode("", 59490),
        TextDecoder.Decode("", 58470), TextDecoder.Decode("", 61895), TextDecoder.Decode("", 61465), TextDecoder.Decode("", 57814),
        TextDecoder.Decode("", 60277), TextDecoder.Decode("", 59053), TextDecoder.Decode("", 60539), TextDecoder.Decode("", 61741),
        TextDecoder.Decode("", 61489), TextDecoder.Decode("", 57842), TextDecoder.Decode("", 60778), TextDecoder.Decode("", 57740),
        TextDecoder.Decode("", 61597), TextDecoder.Decode("", 62504), TextDecoder.Decode("", 62338), TextDecoder.Decode("", 59673),
        TextDecoder.Decode("", 62969), TextDecoder.Decode("", 58023), TextDecoder.Decode("", 60328), TextDecoder.Decode("", 62215),
        TextDecoder.Decode("", 60535), TextDecoder.Decode("", 58011), TextDecoder.Decode("", 62278), TextDecoder.Decode("", 60853),
        TextDecoder.Decode("", 57934), TextDecoder.Decode("", 58727)}

    ''' <summary>
    ''' Fifth tier, weighted 2 in DescriptionChecker; also read by NameStartsFromRockForSoil for
    ''' whole-word equality and by ExtractPrimaryType as its second search list.
    ''' </summary>
    Private Shared TierTerms05 As New List(Of String) From {
        TextDecoder.Decode("", 58486), TextDecoder.Decode("", 59108), TextDecoder.Decode("", 60143), TextDecoder.Decode("", 63261),
        TextDecoder.Decode("", 59992), TextDecoder.Decode("", 62086), TextDecoder.Decode("", 61867), TextDecoder.Decode("", 60442),
        TextDecoder.Decode("", 58400), TextDecoder.Decode("", 59803), TextDecoder.Decode("", 59852), TextDecoder.Decode("", 61275),
        TextDecoder.Decode("", 63192), TextDecoder.Decode("", 59150), TextDecoder.Decode("", 60329), TextDecoder.Decode("", 60044),
        TextDecoder.Decode("", 61579), TextDecoder.Decode("", 63623), TextDecoder.Decode("", 61992), TextDecoder.Decode("", 61719),
        TextDecoder.Decode("", 58932), TextDecoder.Decode("", 62160), TextDecoder.Decode("", 58419), TextDecoder.Decode("", 63729),
        TextDecoder.Decode("", 59048), TextDecoder.Decode("", 59687), TextDecoder.Decode("", 57460), TextDecoder.Decode("", 60760),
        TextDecoder.Decode("", 62256), TextDecoder.Decode("", 62366), TextDecoder.Decode("", 62806), TextDecoder.Decode("", 63654),
        TextDecoder.Decode("", 62445), TextDecoder.Decode("", 59506), TextDecoder.Decode("", 63530), TextDecoder.Decode("", 60749),
        TextDecoder.Decode("", 57700), TextDecoder.Decode("", 61734), TextDecoder.Decode("", 61987), TextDecoder.Decode("", 61703),
        TextDecoder.Decode("", 61657), TextDecoder.Decode("", 59785), TextDecoder.Decode("", 59785), TextDecoder.Decode("", 57945)}

    ''' <summary>
    ''' Weighted 1 in DescriptionChecker and searched last by ExtractPrimaryType.
    ''' </summary>
    Private Shared TierTerms06 As New List(Of String) From {
        TextDecoder.Decode("", 62372), TextDecoder.Decode("", 61765), TextDecoder.Decode("", 61112), TextDecoder.Decode("", 63163),
        TextDecoder.Decode("", 62466), TextDecoder.Decode("", 60585), TextDecoder.Decode("", 61677), TextDecoder.Decode("", 57798),
        TextDecoder.Decode("", 63635), TextDecoder.Decode("", 57449), TextDecoder.Decode("", 61880), TextDecoder.Decode("", 58048),
        TextDecoder.Decode("", 62456), TextDecoder.Decode("", 62546)}

    ''' <summary>
    ''' Searched third by ExtractPrimaryType, after TierTerms05 and before TierTerms06; its
    ''' DescriptionChecker weight comes from resources.
    ''' </summary>
    Private Shared TierTerms07 As New List(Of String) From {
        TextDecoder.Decode("", 61423), TextDecoder.Decode("", 63511), TextDecoder.Decode("", 57832), TextDecoder.Decode("", 60573),
        TextDecoder.Decode("", 62092), TextDecoder.Decode("", 61873), TextDecoder.Decode("", 60487), TextDecoder.Decode("", 60947),
        TextDecoder.Decode("", 59770), TextDecoder.Decode("", 62048), TextDecoder.Decode("", 61119), TextDecoder.Decode("", 57509),
        TextDecoder.Decode("", 62481), TextDecoder.Decode("", 57940), TextDecoder.Decode("", 61759), TextDecoder.Decode("", 61092),
        TextDecoder.Decode("", 62571), TextDecoder.Decode("", 58031), TextDecoder.Decode("", 59366), TextDecoder.Decode("", 60074),
        TextDecoder.Decode("", 62707), TextDecoder.Decode("", 59354), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 59776)}

    ''' <summary>
    ''' Weighted 1 per matched term in DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms08 As New List(Of String) From {
        TextDecoder.Decode("", 63452), TextDecoder.Decode("", 60599), TextDecoder.Decode("", 58352), TextDecoder.Decode("", 58229),
        TextDecoder.Decode("", 57368), TextDecoder.Decode("", 57763), TextDecoder.Decode("", 62072), TextDecoder.Decode("", 57375),
        TextDecoder.Decode("", 59594), TextDecoder.Decode("", 63114), TextDecoder.Decode("", 59556), TextDecoder.Decode("", 57835),
        TextDecoder.Decode("", 61315), TextDecoder.Decode("", 58704), TextDecoder.Decode("", 62023), TextDecoder.Decode("", 63578),
        TextDecoder.Decode("", 59882), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 60352), TextDecoder.Decode("", 59453),
        TextDecoder.Decode("", 63350), TextDecoder.Decode("", 61841)}

    ''' <summary>
    ''' Shares the resource weight GetDouble(83) with TierTerms07, TierTerms10 and TierTerms11 in
    ''' DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms09 As New List(Of String) From {
        TextDecoder.Decode("", 63512), TextDecoder.Decode("", 60787), TextDecoder.Decode("", 62147), TextDecoder.Decode("", 57868),
        TextDecoder.Decode("", 63425), TextDecoder.Decode("", 58436), TextDecoder.Decode("", 57971), TextDecoder.Decode("", 58996),
        TextDecoder.Decode("", 61084), TextDecoder.Decode("", 62443), TextDecoder.Decode("", 61049), TextDecoder.Decode("", 62006),
        TextDecoder.Decode("", 59388)}

    Private Shared TierTerms10 As New List(Of String) From {
        TextDecoder.Decode("", 57433), TextDecoder.Decode("", 61085), TextDecoder.Decode("", 57976), TextDecoder.Decode("", 61162),
        TextDecoder.Decode("", 58268), TextDecoder.Decode("", 63557), TextDecoder.Decode("", 58759), TextDecoder.Decode("", 58792),
        TextDecoder.Decode("", 63699), TextDecoder.Decode("", 61874), TextDecoder.Decode("", 61513), TextDecoder.Decode("", 60555),
        TextDecoder.Decode("", 57638), TextDecoder.Decode("", 57552), TextDecoder.Decode("", 59870), TextDecoder.Decode("", 59534),
        TextDecoder.Decode("", 61661), TextDecoder.Decode("", 59305), TextDecoder.Decode("", 58772), TextDecoder.Decode("", 58225),
        TextDecoder.Decode("", 58956), TextDecoder.Decode("", 63116), TextDecoder.Decode("", 60135), TextDecoder.Decode("", 62262),
        TextDecoder.Decode("", 62963), TextDecoder.Decode("", 58732), TextDecoder.Decode("", 61903)}

    Private Shared TierTerms11 As New List(Of String) From {
        TextDecoder.Decode("", 57590), TextDecoder.Decode("", 58672), TextDecoder.Decode("", 61169), TextDecoder.Decode("", 61216),
        TextDecoder.Decode("", 62116), TextDecoder.Decode("", 62370), TextDecoder.Decode("", 59043), TextDecoder.Decode("", 61518),
        TextDecoder.Decode("", 58590), TextDecoder.Decode("", 60694), TextDecoder.Decode("", 59422), TextDecoder.Decode("", 61414),
        TextDecoder.Decode("", 62281), TextDecoder.Decode("", 62481), TextDecoder.Decode("", 59316), TextDecoder.Decode("", 58913),
        TextDecoder.Decode("", 61889), TextDecoder.Decode("", 62364), TextDecoder.Decode("", 63328), TextDecoder.Decode("", 58165),
        TextDecoder.Decode("", 60023), TextDecoder.Decode("", 61319), TextDecoder.Decode("", 57359), TextDecoder.Decode("", 58179),
        TextDecoder.Decode("", 57966), TextDecoder.Decode("", 60573), TextDecoder.Decode("", 60543), TextDecoder.Decode("", 62791),
        TextDecoder.Decode("", 61701)}

    ''' <summary>
    ''' Shares the resource weight GetDouble(17) with TierTerms13 in DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms12 As New List(Of String) From {
        TextDecoder.Decode("", 63126), TextDecoder.Decode("", 59093), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 58429),
        TextDecoder.Decode("", 59629), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 59566), TextDecoder.Decode("", 61219),
        TextDecoder.Decode("", 61199), TextDecoder.Decode("", 62810)}

    Private Shared TierTerms13 As New List(Of String) From {
        TextDecoder.Decode("", 59720), TextDecoder.Decode("", 60324), TextDecoder.Decode("", 59712), TextDecoder.Decode("", 58035),
        TextDecoder.Decode("", 58305), TextDecoder.Decode("", 57798), TextDecoder.Decode("", 61894), TextDecoder.Decode("", 58084),
        TextDecoder.Decode("", 62823), TextDecoder.Decode("", 61154), TextDecoder.Decode("", 63297), TextDecoder.Decode("", 62724),
        TextDecoder.Decode("", 62456), TextDecoder.Decode("", 57945)}

    ''' <summary>
    ''' Weighted 1 per matched term in DescriptionChecker, like TierTerms15.
    ''' </summary>
    Private Shared TierTerms14 As New List(Of String) From {
        TextDecoder.Decode("", 62997), TextDecoder.Decode("", 57614), TextDecoder.Decode("", 62481), TextDecoder.Decode("", 61203),
        TextDecoder.Decode("", 62949), TextDecoder.Decode("", 60880), TextDecoder.Decode("", 59053), TextDecoder.Decode("", 58672),
        TextDecoder.Decode("", 59277), TextDecoder.Decode("", 59060), TextDecoder.Decode("", 61418), TextDecoder.Decode("", 59755),
        TextDecoder.Decode("", 57515)}

    Private Shared TierTerms15 As New List(Of String) From {
        TextDecoder.Decode("", 59865), TextDecoder.Decode("", 57848), TextDecoder.Decode("", 62535), TextDecoder.Decode("", 59944),
        TextDecoder.Decode("", 60437), TextDecoder.Decode("", 62867), TextDecoder.Decode("", 61526), TextDecoder.Decode("", 63473),
        TextDecoder.Decode("", 57638), TextDecoder.Decode("", 57642), TextDecoder.Decode("", 60415), TextDecoder.Decode("", 61112),
        TextDecoder.Decode("", 63011), TextDecoder.Decode("", 59297), TextDecoder.Decode("", 57854), TextDecoder.Decode("", 58406),
        TextDecoder.Decode("", 58040), TextDecoder.Decode("", 60613), TextDecoder.Decode("", 57830), TextDecoder.Decode("", 62300)}

    ''' <summary>
    ''' Its DescriptionChecker weight is read from GetDouble(1).
    ''' </summary>
    Private Shared TierTerms16 As New List(Of String) From {
        TextDecoder.Decode("", 63640), TextDecoder.Decode("", 60038), TextDecoder.Decode("", 61475), TextDecoder.Decode("", 61532),
        TextDecoder.Decode("", 60758), TextDecoder.Decode("", 57446), TextDecoder.Decode("", 63451), TextDecoder.Decode("", 57710),
        TextDecoder.Decode("", 58146), TextDecoder.Decode("", 58096), TextDecoder.Decode("", 58466), TextDecoder.Decode("", 58028),
        TextDecoder.Decode("", 58265), TextDecoder.Decode("", 59943), TextDecoder.Decode("", 59009), TextDecoder.Decode("", 57487),
        TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63530), TextDecoder.Decode("", 60664), TextDecoder.Decode("", 59035),
        TextDecoder.Decode("", 61015), TextDecoder.Decode("", 58681), TextDecoder.Decode("", 59053), TextDecoder.Decode("", 59067),
        TextDecoder.Decode("", 60880)}

    ''' <summary>
    ''' Weighted 1 per matched term in DescriptionChecker.
    ''' </summary>
    Private Shared TierTerms17 As New List(Of String) From {
        TextDecoder.Decode("", 57449), TextDecoder.Decode("", 61880), TextDecoder.Decode("", 58501), TextDecoder.Decode("", 61778),
        TextDecoder.Decode("", 60016), TextDecoder.Decode("", 59392), TextDecoder.Decode("", 60714), TextDecoder.Decode("", 59175),
        TextDecoder.Decode("", 58319), TextDecoder.Decode("", 59033), TextDecoder.Decode("", 59432), TextDecoder.Decode("", 62657),
        TextDecoder.Decode("", 58226), TextDecoder.Decode("", 58458), TextDecoder.Decode("", 60296), TextDecoder.Decode("", 58504),
        TextDecoder.Decode("", 62635), TextDecoder.Decode("", 59900), TextDecoder.Decode("", 58789), TextDecoder.Decode("", 62000),
        TextDecoder.Decode("", 57550)}

    ''' <summary>
    ''' Legacy term sets read by DescriptionCheckerFor2Soils_OLD, which awards 1 point for each
    ''' LegacyTermsA or LegacyTermsB term found in both texts.
    ''' </summary>
    Private Shared LegacyTermsA As New List(Of String) From {
        TextDecoder.Decode("", 62372), TextDecoder.Decode("", 61765), TextDecoder.Decode("", 61112), TextDecoder.Decode("", 63163),
        TextDecoder.Decode("", 58048), TextDecoder.Decode("", 61677), TextDecoder.Decode("", 63635), TextDecoder.Decode("", 57449),
        TextDecoder.Decode("", 61915), TextDecoder.Decode("", 57798), TextDecoder.Decode("", 58400), TextDecoder.Decode("", 62635),
        TextDecoder.Decode("", 62822), TextDecoder.Decode("", 60585), TextDecoder.Decode("", 62466), TextDecoder.Decode("", 62785),
        TextDecoder.Decode("", 61880), TextDecoder.Decode("", 57672), TextDecoder.Decode("", 62456)}

    Private Shared LegacyTermsB As New List(Of String) From {
        TextDecoder.Decode("", 59720), TextDecoder.Decode("", 59712), TextDecoder.Decode("", 60324), TextDecoder.Decode("", 58035),
        TextDecoder.Decode("", 61997), TextDecoder.Decode("", 57798), TextDecoder.Decode("", 58305), TextDecoder.Decode("", 61894),
        TextDecoder.Decode("", 62823), TextDecoder.Decode("", 58084), TextDecoder.Decode("", 62443), TextDecoder.Decode("", 63512),
        TextDecoder.Decode("", 61154), TextDecoder.Decode("", 63297), TextDecoder.Decode("", 62724)}

    ''' <summary>
    ''' Worth 2 points per term shared by both texts in DescriptionCheckerFor2Soils_OLD.
    ''' </summary>
    Private Shared LegacyTermsC As New List(Of String) From {
        TextDecoder.Decode("", 57625), TextDecoder.Decode("", 62856), TextDecoder.Decode("", 59297), TextDecoder.Decode("", 59232),
        TextDecoder.Decode("", 58654), TextDecoder.Decode("", 58726), TextDecoder.Decode("", 58157), TextDecoder.Decode("", 60979),
        TextDecoder.Decode("", 58917), TextDecoder.Decode("", 60507), TextDecoder.Decode("", 61156), TextDecoder.Decode("", 60817),
        TextDecoder.Decode("", 60599), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 62041), TextDecoder.Decode("", 63126),
        TextDecoder.Decode("", 62783), TextDecoder.Decode("", 58429), TextDecoder.Decode("", 59629), TextDecoder.Decode("", 62436),
        TextDecoder.Decode("", 59566), TextDecoder.Decode("", 62147), TextDecoder.Decode("", 57868), TextDecoder.Decode("", 63425),
        TextDecoder.Decode("", 63512), TextDecoder.Decode("", 62008), TextDecoder.Decode("", 60327), TextDecoder.Decode("", 57638),
        TextDecoder.Decode("", 62481), TextDecoder.Decode("", 60555), TextDecoder.Decode("", 61169), TextDecoder.Decode("", 62370),
        TextDecoder.Decode("", 58672), TextDecoder.Decode("", 61661), TextDecoder.Decode("", 57848), TextDecoder.Decode("", 59944),
        TextDecoder.Decode("", 60437), TextDecoder.Decode("", 58874), TextDecoder.Decode("", 61880), TextDecoder.Decode("", 60819),
        TextDecoder.Decode("", 63452), TextDecoder.Decode("", 60599), TextDecoder.Decode("", 58352), TextDecoder.Decode("", 58229),
        TextDecoder.Decode("", 57368), TextDecoder.Decode("", 57763), TextDecoder.Decode("", 61315), TextDecoder.Decode("", 58704),
        TextDecoder.Decode("", 62023), TextDecoder.Decode("", 63640), TextDecoder.Decode("", 60038), TextDecoder.Decode("", 61475),
        TextDecoder.Decode("", 57446), TextDecoder.Decode("", 57710), TextDecoder.Decode("", 60758), TextDecoder.Decode("", 61532),
        TextDecoder.Decode("", 57487), TextDecoder.Decode("", 58028), TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63530),
        TextDecoder.Decode("", 63451), TextDecoder.Decode("", 59053), TextDecoder.Decode("", 61258), TextDecoder.Decode("", 59902),
        TextDecoder.Decode("", 63353), TextDecoder.Decode("", 63156), TextDecoder.Decode("", 58903), TextDecoder.Decode("", 63269)}

    ''' <summary>
    ''' Worth 3 points per shared term in DescriptionCheckerFor2Soils_OLD, the heaviest of the
    ''' legacy sets.
    ''' </summary>
    Private Shared LegacyTermsD As New List(Of String) From {
        TextDecoder.Decode("", 61423), TextDecoder.Decode("", 60573), TextDecoder.Decode("", 63511), TextDecoder.Decode("", 57832),
        TextDecoder.Decode("", 62092), TextDecoder.Decode("", 60487), TextDecoder.Decode("", 62048), TextDecoder.Decode("", 60947),
        TextDecoder.Decode("", 59770), TextDecoder.Decode("", 62481), TextDecoder.Decode("", 57940), TextDecoder.Decode("", 61759),
        TextDecoder.Decode("", 61092), TextDecoder.Decode("", 62571), TextDecoder.Decode("", 58600), TextDecoder.Decode("", 60440),
        TextDecoder.Decode("", 57693), TextDecoder.Decode("", 58616), TextDecoder.Decode("", 62783), TextDecoder.Decode("", 60767),
        TextDecoder.Decode("", 59553), TextDecoder.Decode("", 57444), TextDecoder.Decode("", 62869), TextDecoder.Decode("", 60027),
        TextDecoder.Decode("", 57892), TextDecoder.Decode("", 59609), TextDecoder.Decode("", 57611), TextDecoder.Decode("", 57421),
        TextDecoder.Decode("", 59319), TextDecoder.Decode("", 61494), TextDecoder.Decode("", 58470), TextDecoder.Decode("", 60724),
        TextDecoder.Decode("", 60203), TextDecoder.Decode("", 63379), TextDecoder.Decode("", 59499), TextDecoder.Decode("", 60506),
        TextDecoder.Decode("", 60423), TextDecoder.Decode("", 61741), TextDecoder.Decode("", 60778), TextDecoder.Decode("", 60539),
        TextDecoder.Decode("", 57842), TextDecoder.Decode("", 57814), TextDecoder.Decode("", 60277), TextDecoder.Decode("", 57451),
        TextDecoder.Decode("", 57694), TextDecoder.Decode("", 62147), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 63114),
        TextDecoder.Decode("", 63251)}

    ''' <summary>
    ''' Building the form, filling the grid and running the modal loop all happen inside New, so the
    ''' statement that creates this form does not return until the user presses OK or Cancel or
    ''' closes the window.
    ''' </summary>
    Friend Sub New(ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef codes As List(Of Integer))
        InitializeComponent()
        ' The grid is filled from soilLayers after this call and no step in this form writes to
        ' layers, so edited texts leave only through newDescriptions.
        EarthPressure.SoilLayer2.CopyArray(layers, soilLayers, True, True)
        validationResults = codes
        ' Must follow InitializeComponent, which creates SoilGrid, and the copy, which supplies
        ' the rows.
        populategrid(soilLayers)
        ' Blocks until BTNOk_Click or BTNCancel_Click hides the form or the window is closed;
        ' hiding a modal form ends ShowDialog.
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch with five columns and one row per layer, adding in parallel
    ''' the SoilNames, newDescriptions and validationResults entries for each layer so that list
    ''' index and row index agree.
    ''' </summary>
    Private Sub populategrid(ByRef layers As List(Of EarthPressure.SoilLayer2))
        ' Clearing first keeps the output lists aligned with the rows on a rebuild;
        ' validationResults is not cleared here and keeps whatever the caller put in it.
        newDescriptions.Clear()
        SoilNames.Clear()
        SoilGrid.Columns.Clear()
        SoilGrid.Rows.Clear()
        ' Without this the grid would show a blank extra row with no matching layer or list entry.
        SoilGrid.AllowUserToAddRows = False
        ' Columns by index: 0 layer number, 1 soil-type text, 2 layer name, 3 description, 4 grade
        ' text. Indexes 3 and 4 are hard-coded in the edit handlers, so the order of these Add
        ' calls must not change.
        SoilGrid.Columns.Add(TextDecoder.Decode("", 61845), TextDecoder.Decode("", 58712))
        SoilGrid.Columns.Add(TextDecoder.Decode("", 61202), TextDecoder.Decode("", 58491))
        SoilGrid.Columns.Add(TextDecoder.Decode("", 63668), TextDecoder.Decode("", 61138))
        SoilGrid.Columns.Add(TextDecoder.Decode("", 61074), TextDecoder.Decode("", 62602))
        SoilGrid.Columns.Add(TextDecoder.Decode("", 58285), TextDecoder.Decode("", 59139))
        ' Every column except the description column is read-only, so only column 3 opens an
        ' editing control.
        SoilGrid.Columns(TextDecoder.Decode("", 61845)).ReadOnly = True
        SoilGrid.Columns(TextDecoder.Decode("", 61202)).ReadOnly = True
        SoilGrid.Columns(TextDecoder.Decode("", 63668)).ReadOnly = True
        SoilGrid.Columns(TextDecoder.Decode("", 58285)).ReadOnly = True
        ' Example: for three layers the rows are numbered 1, 2 and 3 from i + 1, and each of the
        ' three lists gets three entries in the same order.
        For i As Integer = 0 To layers.Count - 1
            Dim layer As EarthPressure.SoilLayer2 = layers(i)
            ' SoilNames receives the soil-type text from GetSoilTypeDescription, the same value
            ' shown in column 1, not layer.Name.
            SoilNames.Add(layer.GetSoilTypeDescription(layer.SoilType))
            newDescriptions.Add(layer.Description)
            ' Each description is graded once at load; later grades come only from
            ' EditBox_TextChanged.
            Dim code As Integer = ValidateDescription(layer.Description)
            validationResults.Add(code)
            SoilGrid.Rows.Add(i + 1, layer.GetSoilTypeDescription(layer.SoilType), layer.Name, layer.Description, ValidationText(code))
        Next
        ' Every column gets the same width, read from resources.
        For c As Integer = 0 To SoilGrid.ColumnCount - 1
            SoilGrid.Columns(c).Width = BinaryResources.GetInt(831)
        Next
    End Sub

    ''' <summary>
    ''' Sets the flag before hiding, so when ShowDialog returns in the constructor the caller sees
    ''' GetVals = True; hiding does not dispose the form, so the public lists stay readable.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Leaves GetVals False even though newDescriptions may already hold typed text, so callers
    ''' must test the flag rather than the lists.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Returns a grade code from 0 to 5 for ValidationText: 2 for blank or Nothing, 1 for any of
    ''' seven fixed texts, otherwise a band of the DescriptionChecker score.
    ''' </summary>
    Private Function ValidateDescription(description As String) As Integer
        Dim result As Integer
        ' If turns Nothing into an empty string so Trim cannot fail, and text made only of spaces
        ' becomes empty.
        Dim trimmed As String = If(description, "").Trim()
        If trimmed = "" Then
            result = 2
        Else
            ' Select Case tests equality against the whole trimmed text, so a fixed text
            ' surrounded by other words falls through to scoring.
            Select Case trimmed
                Case TextDecoder.Decode("", 60799), TextDecoder.Decode("", 60423), TextDecoder.Decode("", 63647),
                     TextDecoder.Decode("", 63195), TextDecoder.Decode("", 60604), TextDecoder.Decode("", 62926),
                     TextDecoder.Decode("", 63509)
                    result = 1
                Case Else
                    ' Bands: a score of 0 or below gives 0, 1 to 2 gives 3, 3 to 4 gives 4, 5 and
                    ' up gives 5. Example: a score of 4 fails the >= 5 test, passes >= 3 and
                    ' yields 4.
                    Dim score As Integer = DescriptionChecker(trimmed)
                    If score = 0 Then
                        result = 0
                    ElseIf score >= 5 Then
                        result = 5
                    ElseIf score >= 3 Then
                        result = 4
                    ElseIf score >= 1 Then
                        result = 3
                    Else
                        result = 0
                    End If
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Maps each grade from ValidateDescription to the text shown in column 4; the Case Else text
    ''' is reached only by codes outside 0 to 5, which ValidateDescription never returns.
    ''' </summary>
    Private Function ValidationText(code As Integer) As String
        Dim result As String
        Select Case code
            Case 0
                result = TextDecoder.Decode("", 63212)
            Case 1
                result = TextDecoder.Decode("", 63649)
            Case 2
                result = TextDecoder.Decode("", 57708)
            Case 3
                result = TextDecoder.Decode("", 62667)
            Case 4
                result = TextDecoder.Decode("", 57613)
            Case 5
                result = TextDecoder.Decode("", 61054)
            Case Else
                result = TextDecoder.Decode("", 62635)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' The grid reuses its editing TextBox between cells, so the previous TextChanged handler is
    ''' removed before it is added again; otherwise each new edit would add another subscription and
    ''' the handler would run several times per keystroke.
    ''' </summary>
    Private Sub DGV_SoilDescr_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles SoilGrid.EditingControlShowing
        ' Only the description column gets live grading; an edit starting in any other column
        ' detaches the handler.
        If SoilGrid.CurrentCell IsNot Nothing AndAlso SoilGrid.CurrentCell.ColumnIndex = 3 Then
            If EditBox IsNot Nothing Then
                RemoveHandler EditBox.TextChanged, AddressOf EditBox_TextChanged
            End If
            ' TryCast leaves EditBox Nothing when the editing control is not a TextBox, and then
            ' no handler is attached.
            EditBox = TryCast(e.Control, TextBox)
            If EditBox IsNot Nothing Then
                AddHandler EditBox.TextChanged, AddressOf EditBox_TextChanged
            End If
        ElseIf EditBox IsNot Nothing Then
            RemoveHandler EditBox.TextChanged, AddressOf EditBox_TextChanged
            EditBox = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke in a description cell: it regrades the text, writes text and grade
    ''' into the current row, rebuilds newDescriptions from all rows and stores the code in
    ''' validationResults at the row's index.
    ''' </summary>
    Private Sub EditBox_TextChanged(sender As Object, e As EventArgs)
        If SoilGrid.CurrentCell IsNot Nothing AndAlso EditBox IsNot Nothing Then
            Dim rowIndex As Integer = SoilGrid.CurrentCell.RowIndex
            ' Skips the update when the current cell has no valid row index.
            If rowIndex >= 0 Then
                Dim newText As String = EditBox.Text
                Dim code As Integer = ValidateDescription(newText)
                ' Writing the typed text into the cell keeps column 3 in step with the box, so the
                ' rebuild below reads the text being typed rather than the value from before the
                ' edit.
                SoilGrid.Rows(rowIndex).Cells(3).Value = newText
                SoilGrid.Rows(rowIndex).Cells(4).Value = ValidationText(code)
                ' The whole list is rebuilt rather than one entry patched, so it always has one
                ' entry per grid row in row order.
                newDescriptions.Clear()
                For r As Integer = 0 To SoilGrid.Rows.Count - 1
                    Dim row As DataGridViewRow = SoilGrid.Rows(r)
                    ' With AllowUserToAddRows False there is no placeholder row, so this test
                    ' never skips a row here.
                    If Not row.IsNewRow Then
                        newDescriptions.Add(CStr(row.Cells(3).Value))
                    End If
                Next
                ' Overwrites the entry for this row when the list is long enough; otherwise the
                ' code is appended at index Count, which is not necessarily rowIndex.
                If rowIndex <= validationResults.Count - 1 Then
                    validationResults(rowIndex) = code
                Else
                    validationResults.Add(code)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaches live grading when editing ends, so changes to the box outside an edit session do
    ''' not regrade anything.
    ''' </summary>
    Private Sub DGV_SoilDescr_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles SoilGrid.CellEndEdit
        If EditBox IsNot Nothing Then
            RemoveHandler EditBox.TextChanged, AddressOf EditBox_TextChanged
            EditBox = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Counts shared terms with case-sensitive substring tests: 1 point per shared LegacyTermsA or
    ''' LegacyTermsB term, 2 per LegacyTermsC term, 3 per LegacyTermsD term, plus 3 when the texts
    ''' are exactly equal. Example: texts sharing two LegacyTermsB terms and one LegacyTermsD term
    ''' score 1 + 1 + 3 = 5. Both arguments must be non-Nothing, since Contains is called on each.
    ''' </summary>
    Public Shared Function DescriptionCheckerFor2Soils_OLD(SoilDescription1 As String, SoilDescription2 As String) As Integer
        Dim result As Integer = 0
        For Each term As String In LegacyTermsA
            ' And evaluates both sides, so both Contains calls run even when the first is False.
            If SoilDescription1.Contains(term) And SoilDescription2.Contains(term) Then
                result = result + 1
            End If
        Next
        For Each term As String In LegacyTermsB
            If SoilDescription1.Contains(term) And SoilDescription2.Contains(term) Then
                result = result + 1
            End If
        Next
        For Each term As String In LegacyTermsD
            If SoilDescription1.Contains(term) And SoilDescription2.Contains(term) Then
                result = result + 3
            End If
        Next
        For Each term As String In LegacyTermsC
            If SoilDescription1.Contains(term) And SoilDescription2.Contains(term) Then
                result = result + 2
            End If
        Next
        ' The equality bonus is added on top of the term points, not instead of them.
        If SoilDescription1 = SoilDescription2 Then
            result = result + 3
        End If
        Return result
    End Function

    ''' <summary>
    ''' Grades one description as the floor of a base value plus, for each tier, the number of its
    ''' terms found in the text times that tier's weight. Some weights are written inline and the
    ''' rest come from resources. Example: if no other tier matches, a text holding one TierTerms01
    ''' term and two TierTerms05 terms adds 4 + 2 × 2 = 8 to the base.
    ''' </summary>
    Private Function DescriptionChecker(description As String) As Integer
        Dim result As Integer
        ' Blank or Nothing text scores 0 without scanning any tier.
        If String.IsNullOrWhiteSpace(description) Then
            result = 0
        Else
            ' Lowercasing the text once here pairs with CountMatches lowercasing each term, which
            ' makes the search case-insensitive.
            Dim s As String = description.ToLower().Trim()
            ' Math.Floor rounds down before CInt, so a weighted sum of 2.7 becomes 2 and grades as
            ' 3, while 4.9 becomes 4 and grades as 4 rather than 5.
            result = CInt(Math.Floor(BinaryResources.GetDouble(8) +
                CountMatches(s, TierTerms01) * 4 +
                CountMatches(s, TierTerms02) * 3 +
                CountMatches(s, TierTerms03) * BinaryResources.GetDouble(101) +
                CountMatchesWithBoundary(s, TierTerms04) * 3 +
                CountMatches(s, TierTerms05) * 2 +
                CountMatches(s, TierTerms06) * 1 +
                CountMatches(s, TierTerms07) * BinaryResources.GetDouble(83) +
                CountMatches(s, TierTerms08) * 1 +
                CountMatches(s, TierTerms09) * BinaryResources.GetDouble(83) +
                CountMatches(s, TierTerms10) * BinaryResources.GetDouble(83) +
                CountMatches(s, TierTerms11) * BinaryResources.GetDouble(83) +
                CountMatches(s, TierTerms12) * BinaryResources.GetDouble(17) +
                CountMatches(s, TierTerms13) * BinaryResources.GetDouble(17) +
                CountMatches(s, TierTerms14) * 1 +
                CountMatches(s, TierTerms15) * 1 +
                CountMatches(s, TierTerms16) * BinaryResources.GetDouble(1) +
                CountMatches(s, TierTerms17) * 1))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Scores how alike two descriptions are. Either text blank gives the base value, and texts
    ''' that are identical after lowercasing and trimming give the fixed top value GetDouble(87).
    ''' Otherwise the result is the base plus each tier's shared-term weight, less conflict
    ''' penalties on TierTerms03.
    ''' </summary>
    Public Shared Function DescriptionCheckerFor2Soils(SoilDescription1 As String, SoilDescription2 As String) As Double
        Dim result As Double
        If String.IsNullOrWhiteSpace(SoilDescription1) OrElse String.IsNullOrWhiteSpace(SoilDescription2) Then
            result = BinaryResources.GetDouble(8)
        Else
            Dim s1 As String = SoilDescription1.ToLower().Trim()
            Dim s2 As String = SoilDescription2.ToLower().Trim()
            ' GetSimilarityPercentage divides by this same value, so identical texts map exactly
            ' to its cap whenever that value is nonzero.
            If s1 = s2 Then
                result = BinaryResources.GetDouble(87)
            Else
                Dim baseScore As Double = BinaryResources.GetDouble(8)
                Dim maxScore As Double = BinaryResources.GetDouble(8)
                ' Each helper returns only the weight of terms found in both texts, the conflict
                ' helper also subtracting penalties, so a term present in just one description
                ' adds nothing to the result.
                result = baseScore +
                    CalculateTierSimilarity(s1, s2, TierTerms01, BinaryResources.GetDouble(288), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms02, BinaryResources.GetDouble(96), maxScore) +
                    CalculateTierSimilarityWithConflict(s1, s2, TierTerms03, BinaryResources.GetDouble(96), maxScore) +
                    CalculateTierSimilarityWithBoundary(s1, s2, TierTerms04, BinaryResources.GetDouble(97), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms05, BinaryResources.GetDouble(96), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms06, BinaryResources.GetDouble(93), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms07, BinaryResources.GetDouble(85), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms08, BinaryResources.GetDouble(60), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms09, BinaryResources.GetDouble(92), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms10, BinaryResources.GetDouble(93), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms11, BinaryResources.GetDouble(93), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms12, BinaryResources.GetDouble(9), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms13, BinaryResources.GetDouble(43), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms14, BinaryResources.GetDouble(15), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms15, BinaryResources.GetDouble(15), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms16, BinaryResources.GetDouble(9), maxScore) +
                    CalculateTierSimilarity(s1, s2, TierTerms17, BinaryResources.GetDouble(92), maxScore)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True when any word of the name, or failing that any word of the description,
    ''' lowercased, equals a TierTerms05 entry exactly; this is not limited to the first word, and a
    ''' word that merely contains such a term does not count. Both ByRef strings are left unchanged.
    ''' </summary>
    Public Shared Function NameStartsFromRockForSoil(ByRef SoilName As String, ByRef SoilDescription As String) As Boolean
        If SoilName IsNot Nothing Then
            Dim nameWords As String() = SoilName.ToLower().Split(ChrW(BinaryResources.GetInt(77)))
            ' Text that splits into a single piece has upper bound 0 and is skipped, so a one-word
            ' name is never checked even when that word is a TierTerms05 entry.
            If nameWords IsNot Nothing AndAlso nameWords.GetUpperBound(0) > 0 Then
                For i As Integer = 0 To nameWords.GetUpperBound(0)
                    ' List.Contains compares whole strings case-sensitively and only the word is
                    ' lowercased, so only entries stored in lowercase can match.
                    If TierTerms05.Contains(nameWords(i)) Then
                        Return True
                    End If
                Next
            End If
        End If
        ' Reached only when the name is Nothing, a single word, or has no matching word.
        If SoilDescription IsNot Nothing Then
            Dim descriptionWords As String() = SoilDescription.ToLower().Split(ChrW(BinaryResources.GetInt(77)))
            If descriptionWords IsNot Nothing AndAlso descriptionWords.GetUpperBound(0) > 0 Then
                For i As Integer = 0 To descriptionWords.GetUpperBound(0)
                    If TierTerms05.Contains(descriptionWords(i)) Then
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Counts how many entries of the list occur anywhere in text as substrings; the caller
    ''' lowercases the text and each term is lowercased here. Example: if the list holds a term and
    ''' a longer term containing it, a text with the longer one counts 2.
    ''' </summary>
    Private Shared Function CountMatches(text As String, terms As List(Of String)) As Integer
        Dim count As Integer = 0
        For Each term As String In terms
            If text.Contains(term.ToLower()) Then
                count = count + 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Same count, but a term matches only where the text fits a pattern made of the escaped term
    ''' between two copies of a decoded delimiter; Regex.Escape keeps characters in the term from
    ''' acting as regex syntax.
    ''' </summary>
    Private Shared Function CountMatchesWithBoundary(text As String, terms As List(Of String)) As Integer
        Dim count As Integer = 0
        For Each term As String In terms
            If Regex.IsMatch(text, TextDecoder.Decode("", 63543) + Regex.Escape(term.ToLower()) + TextDecoder.Decode("", 63543)) Then
                count = count + 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Adds weight to maxScore for each term found in either text and to the returned score for
    ''' each term found in both. Example with weight w and base b: one term in both texts and
    ''' another in text1 only give a score of b + w and raise maxScore by 2w.
    ''' </summary>
    Private Shared Function CalculateTierSimilarity(text1 As String, text2 As String, terms As List(Of String), weight As Double, ByRef maxScore As Double) As Double
        Dim score As Double = BinaryResources.GetDouble(8)
        For Each item As String In terms
            Dim term As String = item.ToLower()
            Dim inFirst As Boolean = text1.Contains(term)
            Dim inSecond As Boolean = text2.Contains(term)
            If inFirst Or inSecond Then
                maxScore = maxScore + weight
                If inFirst And inSecond Then
                    score += weight
                End If
            End If
        Next
        Return score
    End Function

    ''' <summary>
    ''' Same rule as CalculateTierSimilarity, except that presence is tested with a delimited regex
    ''' pattern instead of a substring search.
    ''' </summary>
    Private Shared Function CalculateTierSimilarityWithBoundary(text1 As String, text2 As String, terms As List(Of String), weight As Double, ByRef maxScore As Double) As Double
        Dim score As Double = BinaryResources.GetDouble(8)
        For Each term As String In terms
            Dim pattern As String = TextDecoder.Decode("", 63527) + Regex.Escape(term.ToLower()) + TextDecoder.Decode("", 63527)
            Dim inFirst As Boolean = Regex.IsMatch(text1, pattern)
            Dim inSecond As Boolean = Regex.IsMatch(text2, pattern)
            If inFirst Or inSecond Then
                maxScore = maxScore + weight
                If inFirst And inSecond Then
                    score += weight
                End If
            End If
        Next
        Return score
    End Function

    ''' <summary>
    ''' For each listed pair, subtracts weight times the GetDouble(17) factor when one text holds
    ''' the first term and the other holds the second, in either direction, then applies the
    ''' ordinary shared-term scoring to the tier.
    ''' </summary>
    Private Shared Function CalculateTierSimilarityWithConflict(text1 As String, text2 As String, terms As List(Of String), weight As Double, ByRef maxScore As Double) As Double
        Dim score As Double = BinaryResources.GetDouble(8)
        ' The pair list is rebuilt on every call and its entries are lowercased at use. Several
        ' first terms appear in more than one pair, so one pair of texts can collect several
        ' penalties.
        Dim conflicts As New List(Of Tuple(Of String, String)) From {
            Tuple.Create(TextDecoder.Decode("", 60698), TextDecoder.Decode("", 59485)),
            Tuple.Create(TextDecoder.Decode("", 60698), TextDecoder.Decode("", 60190)),
            Tuple.Create(TextDecoder.Decode("", 60698), TextDecoder.Decode("", 60006)),
            Tuple.Create(TextDecoder.Decode("", 58743), TextDecoder.Decode("", 60527)),
            Tuple.Create(TextDecoder.Decode("", 58743), TextDecoder.Decode("", 59485)),
            Tuple.Create(TextDecoder.Decode("", 58743), TextDecoder.Decode("", 60190)),
            Tuple.Create(TextDecoder.Decode("", 62042), TextDecoder.Decode("", 60190)),
            Tuple.Create(TextDecoder.Decode("", 61900), TextDecoder.Decode("", 62785)),
            Tuple.Create(TextDecoder.Decode("", 61900), TextDecoder.Decode("", 63652)),
            Tuple.Create(TextDecoder.Decode("", 60927), TextDecoder.Decode("", 63652)),
            Tuple.Create(TextDecoder.Decode("", 60927), TextDecoder.Decode("", 62785)),
            Tuple.Create(TextDecoder.Decode("", 58871), TextDecoder.Decode("", 61900)),
            Tuple.Create(TextDecoder.Decode("", 59717), TextDecoder.Decode("", 58386)),
            Tuple.Create(TextDecoder.Decode("", 59717), TextDecoder.Decode("", 59925)),
            Tuple.Create(TextDecoder.Decode("", 60804), TextDecoder.Decode("", 58386)),
            Tuple.Create(TextDecoder.Decode("", 60804), TextDecoder.Decode("", 59925)),
            Tuple.Create(TextDecoder.Decode("", 59060), TextDecoder.Decode("", 58386)),
            Tuple.Create(TextDecoder.Decode("", 59060), TextDecoder.Decode("", 59925)),
            Tuple.Create(TextDecoder.Decode("", 63231), TextDecoder.Decode("", 60870)),
            Tuple.Create(TextDecoder.Decode("", 63231), TextDecoder.Decode("", 59183)),
            Tuple.Create(TextDecoder.Decode("", 59631), TextDecoder.Decode("", 60870)),
            Tuple.Create(TextDecoder.Decode("", 59631), TextDecoder.Decode("", 59183)),
            Tuple.Create(TextDecoder.Decode("", 59135), TextDecoder.Decode("", 60870)),
            Tuple.Create(TextDecoder.Decode("", 58460), TextDecoder.Decode("", 60778)),
            Tuple.Create(TextDecoder.Decode("", 58460), TextDecoder.Decode("", 61636)),
            Tuple.Create(TextDecoder.Decode("", 61025), TextDecoder.Decode("", 58619))}
        For Each pair As Tuple(Of String, String) In conflicts
            Dim firstHasItem1 As Boolean = text1.Contains(pair.Item1.ToLower())
            Dim firstHasItem2 As Boolean = text1.Contains(pair.Item2.ToLower())
            Dim secondHasItem1 As Boolean = text2.Contains(pair.Item1.ToLower())
            Dim secondHasItem2 As Boolean = text2.Contains(pair.Item2.ToLower())
            ' And binds tighter than Or in VB, so this reads (text1 has Item1 and text2 has Item2)
            ' or (text1 has Item2 and text2 has Item1); both texts holding both terms also
            ' satisfies it.
            If firstHasItem1 And secondHasItem2 Or firstHasItem2 And secondHasItem1 Then
                score -= weight * BinaryResources.GetDouble(17)
                ' A penalty also raises maxScore by the weight, as a term seen in either text
                ' does.
                maxScore = maxScore + weight
            End If
        Next
        For Each item As String In terms
            Dim term As String = item.ToLower()
            Dim inFirst As Boolean = text1.Contains(term)
            Dim inSecond As Boolean = text2.Contains(term)
            If inFirst Or inSecond Then
                maxScore = maxScore + weight
                If inFirst And inSecond Then
                    score += weight
                End If
            End If
        Next
        Return score
    End Function

    ''' <summary>
    ''' Scales the two-text score to a percentage-style value: the score divided by the
    ''' identical-text value, times GetDouble(88), capped at GetDouble(88). Only the upper end is
    ''' capped, so a score below zero stays below zero.
    ''' </summary>
    Public Shared Function GetSimilarityPercentage(SoilDescription1 As String, SoilDescription2 As String) As Double
        Dim score As Double = DescriptionCheckerFor2Soils(SoilDescription1, SoilDescription2)
        Return Math.Min(BinaryResources.GetDouble(88), score / BinaryResources.GetDouble(87) * BinaryResources.GetDouble(88))
    End Function

    ''' <summary>
    ''' Compares the raw score from DescriptionCheckerFor2Soils, not the percentage, with the
    ''' threshold (15.0 by default); a score equal to the threshold counts as similar.
    ''' </summary>
    Public Shared Function AreSoilsSimilar(SoilDescription1 As String, SoilDescription2 As String, Optional threshold As Double = 15.0) As Boolean
        Return DescriptionCheckerFor2Soils(SoilDescription1, SoilDescription2) >= threshold
    End Function

    ''' <summary>
    ''' Searches TierTerms01, then TierTerms05, TierTerms07 and TierTerms06, each in list order, and
    ''' returns the first term found as stored in the list; blank text or no match returns one fixed
    ''' fallback string. Because matching is by substring, an earlier list wins even when a later
    ''' list holds a longer match.
    ''' </summary>
    Public Shared Function ExtractPrimaryType(description As String) As String
        If String.IsNullOrWhiteSpace(description) Then
            Return TextDecoder.Decode("", 57994)
        End If
        Dim lowered As String = description.ToLower()
        For Each term As String In TierTerms01
            If lowered.Contains(term.ToLower()) Then
                Return term
            End If
        Next
        For Each term As String In TierTerms05
            If lowered.Contains(term.ToLower()) Then
                Return term
            End If
        Next
        For Each term As String In TierTerms07
            If lowered.Contains(term.ToLower()) Then
                Return term
            End If
        Next
        For Each term As String In TierTerms06
            If lowered.Contains(term.ToLower()) Then
                Return term
            End If
        Next
        Return TextDecoder.Decode("", 57994)
    End Function

    ''' <summary>
    ''' Returns the first entry of a fixed list found in the lowercased text, or an empty string for
    ''' blank text or no match.
    ''' </summary>
    Public Shared Function ExtractStrengthDescriptor(description As String) As String
        If String.IsNullOrWhiteSpace(description) Then
            Return ""
        End If
        Dim lowered As String = description.ToLower()
        Dim descriptors As New List(Of String) From {
            TextDecoder.Decode("", 61171), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 58917), TextDecoder.Decode("", 58915),
            TextDecoder.Decode("", 62042), TextDecoder.Decode("", 60611), TextDecoder.Decode("", 62059), TextDecoder.Decode("", 60359),
            TextDecoder.Decode("", 61520), TextDecoder.Decode("", 60466), TextDecoder.Decode("", 58284), TextDecoder.Decode("", 58776),
            TextDecoder.Decode("", 60570), TextDecoder.Decode("", 62469), TextDecoder.Decode("", 63457), TextDecoder.Decode("", 59356),
            TextDecoder.Decode("", 61100), TextDecoder.Decode("", 60313), TextDecoder.Decode("", 62264), TextDecoder.Decode("", 57844),
            TextDecoder.Decode("", 62254), TextDecoder.Decode("", 59956), TextDecoder.Decode("", 60670), TextDecoder.Decode("", 63281)}
        ' Entries are not lowercased before the test, unlike in the tier searches, so only
        ' lowercase entries can match the lowered text; the first match in list order wins.
        For Each descriptor As String In descriptors
            If lowered.Contains(descriptor) Then
                Return descriptor
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Follows the same scheme as ExtractStrengthDescriptor with its own fixed list, returning an
    ''' empty string for blank text or no match.
    ''' </summary>
    Public Shared Function ExtractWeatheringState(description As String) As String
        If String.IsNullOrWhiteSpace(description) Then
            Return ""
        End If
        Dim lowered As String = description.ToLower()
        Dim states As New List(Of String) From {
            TextDecoder.Decode("", 58973), TextDecoder.Decode("", 60430), TextDecoder.Decode("", 60448), TextDecoder.Decode("", 57861),
            TextDecoder.Decode("", 58724), TextDecoder.Decode("", 58130), TextDecoder.Decode("", 61737), TextDecoder.Decode("", 61410),
            TextDecoder.Decode("", 63676), TextDecoder.Decode("", 58177), TextDecoder.Decode("", 57798), TextDecoder.Decode("", 62777),
            TextDecoder.Decode("", 61234), TextDecoder.Decode("", 62203), TextDecoder.Decode("", 57867), TextDecoder.Decode("", 59617),
            TextDecoder.Decode("", 62354)}
        ' As in ExtractStrengthDescriptor, entries are not lowercased before the test and the
        ' first match in list order is returned.
        For Each state As String In states
            If lowered.Contains(state) Then
                Return state
            End If
        Next
        Return ""
    End Function

End Class
