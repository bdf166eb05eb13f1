Imports System.Math
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms
Imports System
Imports DeepEx.DeepExMath

Partial Module ConnectionLayout

    Partial Public Class SteelConnection
        ''' <summary>
        ''' Returns width = profile d and alfo = profile's height but without the t's
        ''' </summary>
        Public Sub ResetPlateSizes(ByRef MainModel As CountryLookup.ProjectModel)
            ' Any exception is swallowed, so stiffeners already resized before a failure keep
            ' their new sizes and the rest keep their old ones.
            Try
                Dim M_Waler As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(MainModel.Walers, WALER_TAG)
                ' Only SHSmm walers whose design section is hh are resized; every other case
                ' returns with sizes untouched.
                If M_Waler.WalerSectionType <> WalerSectionTypes.SHSmm Then Exit Sub
                Dim n_SP As WaleSectionModule.WaleSection = MainModel.DesignLoads(M_Waler.WL_Index)
                If n_SP.Type <> SteelSectionType.hh Then Exit Sub
                ' Width is the depth less BinaryResources.GetDouble(11) flange thicknesses.
                Dim Wi As Double = n_SP.BM.D - BinaryResources.GetDouble(11) * n_SP.BM.tf
                Dim Hei As Double = n_SP.BM.bf - n_SP.BM.tw
                If n_SP.BM.Type = SteelSectionType.CHS Then
                    ' CHS sections scale the height by BinaryResources.GetDouble(17).
                    Hei = BinaryResources.GetDouble(17) * Hei
                End If
                ' Every stiffener gets the same two values, and an empty list changes nothing.
                For Each M_Stif As Global.HelixPile.SteelConnection.StiffenerPlate In Stiffeners
                    M_Stif.Width = Wi
                    M_Stif.Height = Hei
                Next
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Module
