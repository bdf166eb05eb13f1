' Writes a fixed text header for the pile model's dynamic analysis to file number 1. Most lines
' are constant notes; the rest mix in values from the arguments and the counts of the model's
' Nodes, SecondaryItems and Elements collections. The method changes no model state. It only reads
' those collections and its parameters, so call it after file 1 is open and after the collections
' are filled if the printed counts should match the model.
Imports System.Numerics

Partial Module PileAnalysisModule2
    Partial Public Class PileModel



        ''' <summary>
        ''' PrintLine writes to a file number, so file 1 must already be open for output through
        ''' FileOpen, or every call here raises an error. printLoad and loadValue are passed ByRef
        ''' but never assigned, so the caller's variables keep their values.
        ''' </summary>
        Public Sub recordDynamicANalysis(ByRef printLoad As Boolean, ByRef loadValue As Double, ByVal zw As Double, ByVal loadLevels As Integer)
            ' loadText is only filled and used inside the printLoad branch.
            Dim loadText As String = ""
            If printLoad Then
                ' Assigning a Double to a String converts it implicitly, so the quotient is
                ' written as text. For example, a loadValue of 19620 gives 2, and "2" follows the
                ' heading.
                loadText = loadValue / 9810
                ' The converted load is appended straight after the heading text with no
                ' separator.
                PrintLine(1, "Combined failure mechanism based on Gwizdala" & loadText)
            Else
                ' When printLoad is False, a blank line takes the heading's place, so the lines
                ' below start at the same position either way.
                PrintLine(1, "")
            End If



            ' zw is converted to text with the default number formatting when it is concatenated.
            PrintLine(1, "(HelixEmbedded length.(below shear layer), Zw = " & zw & " in all layers)")
            ' An Integer times a Double gives a Double, so this value can be fractional. For
            ' example, loadLevels 5 and zw 2.5 print 12.5.
            PrintLine(1, "Number of Loading Level: " & loadLevels * zw)
            PrintLine(1, "")
            PrintLine(1, "")
            PrintLine(1, "Combined failure mechanism based on Gwizdala and Hahn Tark's paper")
            PrintLine(1, "DeepNFD / zb10.7m for maximun equivalent to Gwizdala and Hahn Tark's shaft friction  / max-length=HelixEmbededLength  (for Pile 1.016 and other pile=9.9m)")
            PrintLine(1, "Gwizdala and Hahn Tark's paper failure mechanism model by surface setup scenario (z=10.7,Zword=10700mm,max L=HelixEmbeded Length, spt=0.2)")
            PrintLine(1, "Failure mechanism model by depth of helix 2.5Hi and max L=HelixEmbeded Length for other piles")
            PrintLine(1, "HP1.016 (using famous information from pdf of pile tests to show the problem in the LRFDs installation is noticeable for < 10m)")
            PrintLine(1, "implementation of boundaries part 1 and 2 of failure mechanism for effective resistance of soil (for caisson) based on HP1.016m installed in the clay area")
            PrintLine(1, "Calculate By Ar-reducsion factor ")
            PrintLine(1, "As reduction factor (scour helix dia/pile dia)*as.raio")
            PrintLine(1, "stress percentage (by plastic impact model) P%=0.04 * L / D")
            PrintLine(1, "stress percentage P%=0.02 * L / D")
            PrintLine(1, "New content of soil including PWP (based on adhesion method in both cases of existing): by Marlow")
            PrintLine(1, "Nonlinear pile stiffness (based on our formulation in open end, fix end)")
            PrintLine(1, "Monotonic loading with increase in maximum penetration")
            ' The string literal spans two source lines, so the line break and the leading spaces
            ' inside it are written to the file as part of this one PrintLine.
            PrintLine(1, "from the abovementioned reference and explanation of the paper: 
    in the paper, they compared nonlinear dynamic analysis for combined failure mechanism with plug resistance proposed by Fellenius (2002) as below: ")
            PrintLine(1, "q_plug=(1+0.31*D)*(Sumation(si*di)): in which above equation c=0 and c`+K0*tanφ` =1 in case of cohesionless soil.")
            ' This literal also runs across a line break, which is copied into the output as is.
            PrintLine(1, "In Gwizdala and Tarka (2019), they consider   qs=fs*[1+(2*L/D-15)*(D/0.0508)^0.2)] as PWP distribution. It should be compared with the plug resistance proposed by O’Neill and Raines (1991)in the paper of Gwizdala (2010).
 However, PWP is considered in Fellenius and O’Neill methods by just plug resistance, so the authors of plastic impact modelling (Gwizdala and Tarka) decided to consider another approach.")
            PrintLine(1, "In Gwizdala and Hahn Tarka’s paper; it is considered that skin friction is not changed by increasing in the effective stress.")
            PrintLine(1, "")
            PrintLine(1, "4.23- Modification of scour in plug part (use between layer and last node)_20211027 (toe section last state and after keep up to the toe) ")
            PrintLine(1, "4.16- Handle calculation_2 modification 20210820 (h calculation - plug-SCOUR section - cone)")
            PrintLine(1, "")
            PrintLine(1, "")


            ' These values are fixed text, not taken from any parameter or model data.
            PrintLine(1, "Zword=  11000,11200, 11400,11600,11800,12000,12200,12400,12600")

            PrintLine(1, "The beginning failure mechanism model by top of helix, tip of pile and scour location by plug in the Gwizdala and Hahn Tark's paper")
            PrintLine(1, "gw1 : add effective p-y resistance of soil behind the pile in gwizdala/Hahn Tark trace to determine what coefficient should use for skin friction - idea of shear coe=1 or source of this coe ")
            PrintLine(1, "gw2 : if shaft friction was reduced in caisson by gwizdala model as long as it was maybe 50% - compare by nonlinear loading part ")
            PrintLine(1, "gw3 : try scour-normal for determine the value of coefficient for scour next to the pile in caisson (to decrease a limited value of toe before using plug scour and helix scour) ")
            PrintLine(1, "gw4 : compare the equation of Fellenius with Hahn tark's equation and try to considre effect of negative sign in both of the equation  ")
            PrintLine(1, "")
            PrintLine(1, "gw5 : trying effect of negative skin canculation by ")
            PrintLine(1, "gw6 : trying reduction of skin friction by gwizdala equation - also seems about 2.5D in helix - it can be for all values of skin friction in piles")

            ' + binds tighter than &, so the count plus one is added as a number before it is
            ' joined to the text. For example, 20 nodes print 21.
            PrintLine(1, "Initial scour condition Top section will be total number of nodes or actual nodes is " & Me.Nodes.Count + 1)
            PrintLine(1, "4.16- Handle calculation_2 modification _20211007 (h calculation - cone- plug) (toe section last state and after keep up to the toe) ")
            PrintLine(1, "")
            PrintLine(1, "Create Layer3 at start of penetration for scour and plug mechanisms  (also define offset in surface): L3 Boolean")
            PrintLine(1, "add Section at new end of pile tip projection of plug inside pile tip: end0 Boolean")

            ' The SecondaryItems count plus one is followed directly by the next phrase with no
            ' space. The parenthesised sum adds both collection counts and one, so 3 secondary
            ' items and 10 elements print 14.
            PrintLine(1, "The shear layer will be created in last nodes (next layer) Layer 3 fir plug and scour skipping and tip section will be " & Me.SecondaryItems.Count + 1 & "Initial scour condition last state and after will be total number of nodes and nodes is " & (Me.SecondaryItems.Count + Me.Elements.Count + 1))
            PrintLine(1, "Tip section comparing to muliple of spt/D to use before considering this value for hand calculation & analysishave")
            PrintLine(1, "")
            PrintLine(1, "Total Resistance model")
            PrintLine(1, "helix leading edge, scour (cone and plug), helix bottom (for looping each time)")
            ' This line has the same wording as the earlier Nodes line, but it counts
            ' SecondaryItems instead.
            PrintLine(1, "Initial scour condition Top section will be total number of nodes or actual nodes is " & Me.SecondaryItems.Count + 1)
            PrintLine(1, "4.16- Handle calculation_2 modification_20211027 (toe section last state and after keep up to the toe - scour modification along plug part)")
            PrintLine(1, "")
            PrintLine(1, "Total side friction-Gwizdala mech. model side friction-Gwizdala mech. model :")
            PrintLine(1, "")
            PrintLine(1, "Total tip resistance")
            PrintLine(1, "")
            PrintLine(1, "")
            ' Three trailing blank lines separate this header from whatever is written to file 1
            ' next.
            PrintLine(1, "")


        End Sub

    End Class

End Module
