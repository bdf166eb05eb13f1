' Holds the program-wide list of timber design code factor sets and the class that fills each set.
' SetUpTimberDesignCodes clears the list and adds four entries in a fixed order: service, AASHTO
' LRFD 6, NYC DEP service and AASHTO LRFD 9th. These list positions match the Code* constants 0 to
' 3. Each setter marks its entry as service or strength and reads the flexure, shear, compression,
' bearing, tension, stiffness and deflection factors from resource values. Optimize reads
' IsService to decide whether a material factor is applied to stress checks.
Partial Module TimberDesignModule

#Region "Timber"
    ''' <summary>
    ''' Empty until SetUpTimberDesignCodes runs, so lookups by the Code* constants need that call
    ''' first.
    ''' </summary>
    Public TimberDesignCodes As List(Of TimberDesignCode) = New List(Of TimberDesignCode)

    Public Sub SetUpTimberDesignCodes()
        'timber code check
        Dim DesignCodeStandards As New TimberDesignCode
        ' This instance exists only to call SetDefaultCodes and is not added to the list.
        DesignCodeStandards.SetDefaultCodes(TimberDesignCodes)
    End Sub

    ''' <summary>
    ''' One named set of factors applied to timber member checks; an entry is blank until one of the
    ''' Set* methods fills it.
    ''' </summary>
    Public Class TimberDesignCode
        Public IsService As Boolean 'if false, it is strength
        Public Name As String
        Public FlexureFactor As Double
        Public CompressionFactor As Double
        Public BearingFactor As Double
        Public ShearFactor As Double
        Public TensionFactor As Double
        Public StiffnessFactor As Double
        Public DeflectionFactor As Double
        ''' <summary>
        ''' Only SetServiceNYCDEP assigns these two fields; every other entry keeps False and 0.
        ''' </summary>
        Public AppliesWetUse As Boolean
        Public WetUseFactor As Double

        ''' <summary>
        ''' Each constant equals the position SetDefaultCodes gives that code in the list.
        ''' </summary>
        Public Const CodeService As Integer = 0
        Public Const CodeAashtoLrfd6 As Integer = 1
        Public Const CodeNycDep As Integer = 2
        Public Const CodeAashtoLrfd9th As Integer = 3
        Sub New()

        End Sub

        Public Sub SetDefaultCodes(ByRef ListCodes As List(Of TimberDesignCode))

            ' Clearing first means a repeated call replaces the entries instead of appending
            ' duplicates.
            ListCodes.Clear()
            Dim nn As New TimberDesignCode
            nn.SetService()
            ListCodes.Add(nn)
            ' A fresh instance before each setter keeps the entries from sharing one object, which
            ' would leave every slot holding the last code set.
            nn = New TimberDesignCode

            nn.SetAASHTO_LRFD6()
            ListCodes.Add(nn)
            nn = New TimberDesignCode

            'service
            nn.SetServiceNYCDEP()
            ListCodes.Add(nn)
            Dim gg As New TimberDesignCode
            gg.SetAASHTO_LRFD9th()
            ListCodes.Add(gg)
        End Sub
        ''' <summary>
        ''' Strength set with unrounded factors; compression and bearing come from the same resource
        ''' value.
        ''' </summary>
        Public Sub SetAASHTO_LRFD6()
            IsService = BinaryResources.GetInt(1) <> 0
            Name = TextDecoder.Decode("", 60505)
            FlexureFactor = BinaryResources.GetDouble(251)
            ShearFactor = BinaryResources.GetDouble(234)
            CompressionFactor = BinaryResources.GetDouble(247)
            BearingFactor = BinaryResources.GetDouble(247)
            TensionFactor = BinaryResources.GetDouble(155)
            StiffnessFactor = BinaryResources.GetDouble(502)
            DeflectionFactor = BinaryResources.GetDouble(58)
        End Sub

        Public Sub SetService()
            IsService = BinaryResources.GetInt(0) <> 0
            Name = TextDecoder.Decode("", 57521)
            ' Service factors are rounded to a resource-defined number of digits, except
            ' StiffnessFactor, which is kept as read.
            FlexureFactor = Math.Round(BinaryResources.GetDouble(2700), BinaryResources.GetInt(2))
            ShearFactor = Math.Round(BinaryResources.GetDouble(5), BinaryResources.GetInt(2))
            CompressionFactor = Math.Round(BinaryResources.GetDouble(1012), BinaryResources.GetInt(2))
            BearingFactor = Math.Round(BinaryResources.GetDouble(2701), BinaryResources.GetInt(2))
            TensionFactor = Math.Round(BinaryResources.GetDouble(169), BinaryResources.GetInt(2))
            StiffnessFactor = BinaryResources.GetDouble(502)
            DeflectionFactor = Math.Round(BinaryResources.GetDouble(474), BinaryResources.GetInt(2))
            ' The final Name embeds the rounded compression and flexure factors and replaces the
            ' name assigned above.
            Name = TextDecoder.Decode("", 61130) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59473) & CompressionFactor & TextDecoder.Decode("", 59345) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60058) & FlexureFactor
        End Sub

        ''' <summary>
        ''' Matches SetService except for the bearing factor's resource, the wet-use settings and a
        ''' single Name assignment.
        ''' </summary>
        Public Sub SetServiceNYCDEP()
            IsService = BinaryResources.GetInt(0) <> 0
            FlexureFactor = Math.Round(BinaryResources.GetDouble(2700), BinaryResources.GetInt(2))
            ShearFactor = Math.Round(BinaryResources.GetDouble(5), BinaryResources.GetInt(2))
            CompressionFactor = Math.Round(BinaryResources.GetDouble(1012), BinaryResources.GetInt(2))
            BearingFactor = Math.Round(BinaryResources.GetDouble(2702), BinaryResources.GetInt(2))
            TensionFactor = Math.Round(BinaryResources.GetDouble(169), BinaryResources.GetInt(2))
            StiffnessFactor = BinaryResources.GetDouble(502)
            DeflectionFactor = Math.Round(BinaryResources.GetDouble(474), BinaryResources.GetInt(2))
            Name = TextDecoder.Decode("", 61800) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58271) & CompressionFactor & TextDecoder.Decode("", 62464) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63734) & FlexureFactor
            ' The wet-use flag is read from a resource integer, and WetUseFactor is stored whether
            ' or not it applies.
            AppliesWetUse = BinaryResources.GetInt(0) <> 0
            WetUseFactor = BinaryResources.GetDouble(447)
        End Sub

        ''' <summary>
        ''' Takes every factor from the same resources as SetAASHTO_LRFD6, so the two entries differ
        ''' only in Name.
        ''' </summary>
        Public Sub SetAASHTO_LRFD9th()
            IsService = BinaryResources.GetInt(1) <> 0
            Name = TextDecoder.Decode("", 62766)
            FlexureFactor = BinaryResources.GetDouble(251)
            ShearFactor = BinaryResources.GetDouble(234)
            CompressionFactor = BinaryResources.GetDouble(247)
            BearingFactor = BinaryResources.GetDouble(247)
            TensionFactor = BinaryResources.GetDouble(155)
            StiffnessFactor = BinaryResources.GetDouble(502)
            DeflectionFactor = BinaryResources.GetDouble(58)
        End Sub


    End Class

#End Region

End Module
