Partial Module CodeTables
    Friend Sub SetDefault_HelicalAnchors(ByRef r() As HelicalAnchor, ByVal u As Integer)

        ReDim r(BinaryResources.GetInt(14) - 1)

        Dim i, ii As Integer
        '1- HX-5
        ii = BinaryResources.GetInt(1) : r(ii) = New HelicalAnchor : With r(ii)
            .Name = "HX-5"
            .Manufacturer = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .Telephone = "+1-555-0100"
            .PipeDiameter = BinaryResources.GetDouble(4069) : .PipeThickness = BinaryResources.GetDouble(1592) : .CrossSectionArea = BinaryResources.GetDouble(4070) : .YieldStrength = BinaryResources.GetDouble(98) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = BinaryResources.GetDouble(4071) : .SectionModulusX = BinaryResources.GetDouble(199) : .PlasticModulusX = BinaryResources.GetDouble(4072) : .RadiusOfGyration = BinaryResources.GetDouble(4073) : .TorsionalConstant = BinaryResources.GetDouble(4074)
            .YieldTorque = BinaryResources.GetDouble(4075) : .Tplastic = BinaryResources.GetDouble(4076) : .ShaftCapacity = BinaryResources.GetDouble(4077)
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(491) : .AhelixEffective = BinaryResources.GetDouble(4073) : .ShaftResistance = BinaryResources.GetDouble(2204) : .QsAll = BinaryResources.GetDouble(4077) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
            .TipStiffness = BinaryResources.GetDouble(85) : .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '2- HX-6
        ii = BinaryResources.GetInt(0) : r(ii) = New HelicalAnchor : With r(ii)
            .Name = "HX-6"
            .Manufacturer = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .Telephone = "+1-555-0100"
            .PipeDiameter = BinaryResources.GetDouble(2513) : .PipeThickness = BinaryResources.GetDouble(919) : .CrossSectionArea = BinaryResources.GetDouble(4078) : .YieldStrength = BinaryResources.GetDouble(98) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = BinaryResources.GetDouble(4079) : .SectionModulusX = BinaryResources.GetDouble(4080) : .PlasticModulusX = BinaryResources.GetDouble(4081) : .RadiusOfGyration = BinaryResources.GetDouble(4082) : .TorsionalConstant = BinaryResources.GetDouble(4083)
            .YieldTorque = BinaryResources.GetDouble(3153) : .Tplastic = BinaryResources.GetDouble(864) : .ShaftCapacity = BinaryResources.GetDouble(4077)
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
            .TipStiffness = BinaryResources.GetDouble(690) : .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '3- HX-8
        i = BinaryResources.GetInt(3) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-8"
            .Manufacturer = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .Telephone = "+1-555-0100"
            .PipeDiameter = BinaryResources.GetDouble(315) : .PipeThickness = BinaryResources.GetDouble(4084) : .CrossSectionArea = BinaryResources.GetDouble(4085) : .YieldStrength = BinaryResources.GetDouble(98) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = BinaryResources.GetDouble(4086) : .SectionModulusX = BinaryResources.GetDouble(4087) : .PlasticModulusX = BinaryResources.GetDouble(4088) : .RadiusOfGyration = BinaryResources.GetDouble(4089) : .TorsionalConstant = BinaryResources.GetDouble(4090)
            .YieldTorque = BinaryResources.GetDouble(219) : .Tplastic = BinaryResources.GetDouble(1022) : .ShaftCapacity = BinaryResources.GetDouble(4077)
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(4091) : .ShaftResistance = BinaryResources.GetDouble(4092) : .QsAll = BinaryResources.GetDouble(4093) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
            .TipStiffness = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(95)
        End With


        '4- HX-10
        i = BinaryResources.GetInt(2) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-10"
            .Manufacturer = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .Telephone = "+1-555-0100"
            .PipeDiameter = BinaryResources.GetDouble(503) : .PipeThickness = BinaryResources.GetDouble(4094) : .CrossSectionArea = BinaryResources.GetDouble(4095) : .YieldStrength = BinaryResources.GetDouble(98) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = BinaryResources.GetDouble(4096) : .SectionModulusX = BinaryResources.GetDouble(4097) : .PlasticModulusX = BinaryResources.GetDouble(4098) : .RadiusOfGyration = BinaryResources.GetDouble(4099) : .TorsionalConstant = BinaryResources.GetDouble(4100)
            .YieldTorque = BinaryResources.GetDouble(113) : .Tplastic = BinaryResources.GetDouble(4101)
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            .ShaftCapacity = BinaryResources.GetDouble(4077)
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(4102) : .ShaftResistance = BinaryResources.GetDouble(4103) : .QsAll = BinaryResources.GetDouble(4104) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

            .TipStiffness = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(326)
        End With


        '5- HX-3/4
        i = BinaryResources.GetInt(15) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-3/4"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(43) : .PipeThickness = BinaryResources.GetDouble(467)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(93) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = BinaryResources.GetDouble(135) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            .ShaftCapacity = BinaryResources.GetDouble(89)
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
            .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '6- HX-3
        i = BinaryResources.GetInt(16) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-3"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(43) : .PipeThickness = BinaryResources.GetDouble(467) : .ShaftCapacity = BinaryResources.GetDouble(89)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(92) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324) : .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '7- HX-2
        i = BinaryResources.GetInt(17) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-2"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(43) : .PipeThickness = BinaryResources.GetDouble(1) : .ShaftCapacity = BinaryResources.GetDouble(4105)

            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(4106) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '8- HX-1.5
        i = BinaryResources.GetInt(18) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-1.5"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(43) : .PipeThickness = BinaryResources.GetDouble(1)
            .ShaftCapacity = BinaryResources.GetDouble(4105)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(1657) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
        End With

        '9- HX-1
        i = BinaryResources.GetInt(19) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-1"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(15) : .PipeThickness = BinaryResources.GetDouble(1)
            .ShaftCapacity = BinaryResources.GetDouble(3534)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(306) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
        End With
        '10- HX-1.75
        i = BinaryResources.GetInt(20) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-1.75"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(15) : .PipeThickness = BinaryResources.GetDouble(1)
            .ShaftCapacity = BinaryResources.GetDouble(3534)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(367) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With
        End With

        '11- HX-2.5
        i = BinaryResources.GetInt(21) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-2.5"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(15) : .PipeThickness = BinaryResources.GetDouble(146)
            .ShaftCapacity = BinaryResources.GetDouble(4107)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(327) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '12- HX-2.75
        i = BinaryResources.GetInt(22) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-2.75"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(15) : .PipeThickness = BinaryResources.GetDouble(146)
            .ShaftCapacity = BinaryResources.GetDouble(4107)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(880) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '13- HX-3.5
        i = BinaryResources.GetInt(23) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-3.5"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(1)
            .ShaftCapacity = BinaryResources.GetDouble(4109)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(359) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '14- HX-4
        i = BinaryResources.GetInt(24) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-4"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(1)
            .ShaftCapacity = BinaryResources.GetDouble(4109)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(309) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '15- HX-5
        i = BinaryResources.GetInt(25) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-5"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(186)
            .ShaftCapacity = BinaryResources.GetDouble(4110)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(661) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '16- HX-6
        i = BinaryResources.GetInt(26) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-6"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(186)
            .ShaftCapacity = BinaryResources.GetDouble(4110)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(317) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '17- HX-7
        i = BinaryResources.GetInt(27) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-7"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(161)
            .ShaftCapacity = BinaryResources.GetDouble(4111)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(742) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With

        '18- HX-8
        i = BinaryResources.GetInt(28) : r(i) = New HelicalAnchor : With r(i)
            .Name = "HX-8"
            .Manufacturer = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .Telephone = "15550100"
            .PipeDiameter = BinaryResources.GetDouble(4108) : .PipeThickness = BinaryResources.GetDouble(161)
            .ShaftCapacity = BinaryResources.GetDouble(4111)
            .CrossSectionArea = BinaryResources.GetDouble(231) * (.PipeDiameter ^ BinaryResources.GetDouble(11) - (.PipeDiameter - BinaryResources.GetDouble(11) * .PipeThickness) ^ BinaryResources.GetDouble(11)) : .TipStiffness = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(1019) : .YieldStrength = BinaryResources.GetDouble(317) : .UltimateStrength = BinaryResources.GetDouble(324)
            .MomentOfInertia = StrutFunctions.PipeI(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .SectionModulusX = StrutFunctions.PipeSxx(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .PlasticModulusX = StrutFunctions.PipeZ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .RadiusOfGyration = Math.Round(Math.Sqrt(.MomentOfInertia / .CrossSectionArea), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .TorsionalConstant = StrutFunctions.PipeJ(.PipeDiameter, .PipeThickness, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .YieldTorque = Math.Round(.TorqueRating * .TipStiffness, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.YieldTorque * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .Helices(BinaryResources.GetInt(0) - 1)
            .Helices(BinaryResources.GetInt(1)) = New HelixPlate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .Helices(BinaryResources.GetInt(1))
                .HelixDiameter = BinaryResources.GetDouble(95) : .HelixThickness = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .ShaftResistance = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .Spacing = BinaryResources.GetDouble(43) * .HelixDiameter / BinaryResources.GetDouble(95)
            End With

        End With


        '------------------------------------------------------------------------------------
        For i = BinaryResources.GetInt(1) To If(CountryLookup.Project3D.ExtraSettings IsNot Nothing, CountryLookup.Project3D.ExtraSettings.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(15)) Step BinaryResources.GetInt(0)
            With r(i)
                .TipCapacity = .CrossSectionArea * .UltimateStrength : .ShaftCapacity = .CrossSectionArea * .YieldStrength : .Nhelix = BinaryResources.GetInt(0) : .Helices(BinaryResources.GetInt(1)).Pitch = BinaryResources.GetDouble(43) : .InitialOffset = BinaryResources.GetDouble(17) : .ElasticModulus = BinaryResources.GetDouble(624)
            End With
        Next


        If u <> BinaryResources.GetInt(0) Then
            Dim Converter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)))
            ii = CountryLookup.HelicalAnchors().GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To ii Step BinaryResources.GetInt(0)
                With r(i)
                    .ModifyUnits(Converter, BinaryResources.GetInt(0) <> 0)
                End With
            Next
        End If
    End Sub


End Module
