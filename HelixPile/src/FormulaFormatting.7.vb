' Builds Office Math markup strings, each a fraction with a "max" expression over two braced
' groups and a third term on top and a three-part sum below, and appends each one as a Line record
' to Formulas. Each of the five public subs on FractionBuilder concatenates m:r/m:t runs and
' size-15 sub/superscript blocks into Fraction, NumeratorMin and Denominator sections. It then
' places that markup with fixed tags, a caption and an expression in a 17-slot array and joins it.
' The shown code touches no shared state except Formulas, and each call adds exactly one entry.
' The Extended subs print their Double arguments in the denominator, the plain subs print the
' literal digits 1, 2 and 3, and the MergeParameter sub takes its caption and expression from its
' merged arguments.
Partial Module FormulaFormatting
    Partial Public Class FractionBuilder
        '----------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------------------
        Public Sub Add_FractionOneByTwoExtended(ByRef symbol As String, ByRef symbolSubscript As String, ByRef firstTerm As String, ByRef firstSubscript As String, ByRef firstSuperscript As String, ByRef secondTerm As String,
                                        ByRef secondSubscript As String, ByRef secondSuperscript As String, ByRef thirdTerm As String, ByRef thirdSubscript As String, ByRef thirdSuperscript As String, ByRef caption As String, ByRef expression As String,
                                        ByRef firstValue As Double, ByRef firstPower As Double, ByRef secondPower As Double, ByRef secondValue As Double, ByRef thirdPower As Double, ByRef thirdValue As Double)
            ' Builds a single record. The numerator reads symbol, "max", two braced groups and a
            ' bare third term. The denominator prints firstValue, secondValue and thirdValue
            ' through Str, and the string superscript arguments decide whether each number gets a
            ' power. Markup accumulates in text and reaches Formulas only at the end. No ByRef
            ' argument is assigned anywhere in this method, so caller variables come back
            ' unchanged.
            Dim text As String = "       <Fraction>" + vbCrLf
            '--------------------------------------
            text = text + "        <NumeratorMin>" + vbCrLf
            ' Only the Fraction and NumeratorMin opening tags end with vbCrLf. Every later
            ' fragment is joined with no line break, keeping the leading spaces written inside
            ' each literal.
            text = text + "         <Expression>"
            ' symbol is inserted into m:t exactly as given, with no escaping, so it must already
            ' be valid XML character data. A Nothing string concatenates as empty text.
            text = text + "<m:r><m:t>" + symbol + "</m:t></m:r>"
            ' VB string comparison treats Nothing as equal to "", so a missing subscript and an
            ' empty one both skip the sSub opening and its text.
            If symbolSubscript <> "" Then
                ' Every sub- and superscript block in this file uses the same fixed m:sz value of
                ' 15 inside its control properties. Changing the size means editing each copy of
                ' this literal.
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + symbolSubscript
                text = text + "</m:t></m:r>"
            End If
            ' This closing fragment follows the If block. It is written on every call, whatever
            ' symbolSubscript holds.
            text = text + "         </m:e></m:sSub>"
            '--------------------------------------------
            text = text + "         <m:r><m:t> </m:t></m:r>"
            ' "max" and the spaces around it are plain text runs. The spacing on screen therefore
            ' comes from these literal space characters.
            text = text + "         <m:r><m:t>max</m:t></m:r>"
            text = text + "         <m:r><m:t> </m:t></m:r>"
            '----------------------------------
            '-----------------------------------------------
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' firstTerm goes in verbatim, like symbol.
            text = text + "          <m:r><m:t>" + firstTerm + "</m:t></m:r>"
            If firstSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + firstSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            ' The superscript test is independent of the subscript test. A term can carry both,
            ' and the subscript markup is always written first.
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + firstSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            ' The closing brace is a separate literal run, so the braces come out even when every
            ' optional block is skipped.
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '--------------------------------------
            text = text + " <m:r><m:t> </m:t></m:r>"
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' The second group repeats the first group's layout, driven by secondTerm,
            ' secondSubscript and secondSuperscript.
            text = text + "          <m:r><m:t>" + secondTerm + "</m:t></m:r>"
            If secondSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + secondSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            ' secondSuperscript is read again in the denominator, where it decides whether
            ' secondValue gets a power.
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '----------------------------------
            '--------
            text = text + "          <m:r><m:t>" + thirdTerm + "</m:t></m:r>"
            If thirdSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + thirdSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            ' thirdSuperscript likewise controls whether the denominator shows thirdPower on
            ' thirdValue.
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            ' Closes the numerator's Expression and NumeratorMin before the Denominator opens.
            ' Unlike the numerator opening, the Denominator tag has no vbCrLf.
            text = text + "         </m:Expression>"
            text = text + "       </NumeratorMin>"
            '-------
            text = text + "        <Denominator>"
            text = text + "         <Expression>"
            '------------------------------------
            text = text + "<m:r><m:t>" + Str(firstValue) + "</m:t></m:r>"
            ' The string firstSuperscript only switches the power on. The Double firstPower
            ' supplies the printed digits, so firstSuperscript "2" with firstPower 3 renders the
            ' power as " 3". When firstSuperscript is empty, firstPower is ignored.
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(firstPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            '-----------------------------------
            text = text + "        <m:r><m:t> </m:t></m:r>"
            ' A single plus sign, padded by space runs, is the only operator in the denominator.
            ' It sits between the first and second values.
            text = text + "        <m:r><m:t>+</m:t></m:r>"
            text = text + "        <m:r><m:t> </m:t></m:r>"
            '--------------------------------------
            text = text + "<m:r><m:t>" + Str(secondValue) + "</m:t></m:r>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(secondPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            '--------------------------------------
            text = text + "<m:r><m:t>" + Str(thirdValue) + "</m:t></m:r>"
            ' thirdPower appears only when thirdSuperscript is non-empty. A zero power is still
            ' printed, as " 0", if the switch string is set.
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(thirdPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </Denominator>"
            '--------------------------------------------
            text = text + "       </Fraction>"
            '--------------------------------------------
            Dim line = New String(16) {}
            ' The slots are assigned out of order, but the output follows index order: Line
            ' opening tag, fraction markup, Expression tag, caption, expression, closing Line tag.
            line(1) = text
            line(0) = "<Line Name='Abc'>"
            line(3) = caption
            line(2) = "<Expression>"
            ' For example, caption "C" and expression "E" produce "<Line Name='Abc'>" + fraction +
            ' "<Expression>C" + "E</Line>". No separator or closing Expression tag is added
            ' between caption and expression.
            line(15) = expression
            line(16) = "</Line>"
            ' String.Concat joins the array elements in index order with nothing between them.
            text = String.Concat(line)
            ' Formulas gets exactly one Add per call. Calling twice with the same arguments adds
            ' two identical entries.
            Formulas.Add(text)
        End Sub
        '---------------------------------------------------------------------------------
        Public Sub Add_FractionOneByTwo(ByRef symbol As String, ByRef symbolSubscript As String, ByRef firstTerm As String, ByRef firstSubscript As String, ByRef firstSuperscript As String, ByRef secondTerm As String,
                                        ByRef secondSubscript As String, ByRef secondSuperscript As String, ByRef thirdTerm As String, ByRef thirdSubscript As String, ByRef thirdSuperscript As String, ByRef caption As String, ByRef expression As String)
            ' Takes the same text arguments as the Extended form but no numbers. The denominator
            ' is made of the literal digits 1, 2 and 3, and secondSuperscript and thirdSuperscript
            ' become the powers on 2 and 3 as written, instead of switching Double powers on.
            Dim text As String = "       <Fraction>" + vbCrLf
            '--------------------------------------
            text = text + "        <NumeratorMin>" + vbCrLf
            text = text + "         <Expression>"
            ' The numerator from here to NumeratorMin matches Add_FractionOneByTwoExtended
            ' fragment for fragment, so a layout change there must be copied here too.
            text = text + "<m:r><m:t>" + symbol + "</m:t></m:r>"
            If symbolSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + symbolSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            '--------------------------------------------
            text = text + "         <m:r><m:t> </m:t></m:r>"
            text = text + "         <m:r><m:t>max</m:t></m:r>"
            text = text + "         <m:r><m:t> </m:t></m:r>"
            '----------------------------------
            '-----------------------------------------------
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' The first group's subscript and superscript appear only in the numerator here. The
            ' denominator's 1 never reads firstSuperscript.
            text = text + "          <m:r><m:t>" + firstTerm + "</m:t></m:r>"
            If firstSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + firstSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + firstSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '--------------------------------------
            text = text + " <m:r><m:t> </m:t></m:r>"
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            text = text + "          <m:r><m:t>" + secondTerm + "</m:t></m:r>"
            If secondSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + secondSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '----------------------------------
            '--------
            text = text + "          <m:r><m:t>" + thirdTerm + "</m:t></m:r>"
            If thirdSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + thirdSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </NumeratorMin>"
            '-------
            text = text + "        <Denominator>"
            ' The denominator has no numeric arguments, so its layout is the same on every call
            ' apart from the two optional powers.
            text = text + "         <Expression>"
            '------------------------------------
            text = text + "        <m:r><m:t>1</m:t></m:r>"
            '-----------------------------------
            text = text + "        <m:r><m:t> </m:t></m:r>"
            ' The literal 1 is written without any superscript block, then the padded plus sign
            ' follows it.
            text = text + "        <m:r><m:t>+</m:t></m:r>"
            text = text + "        <m:r><m:t> </m:t></m:r>"
            '--------------------------------------
            text = text + "<m:r><m:t>2</m:t></m:r>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"

            '--------------------------------------
            text = text + "<m:r><m:t>3</m:t></m:r>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            ' Closes the denominator's Expression and Denominator, then the Fraction.
            text = text + "         </m:Expression>"
            text = text + "       </Denominator>"
            '--------------------------------------------
            text = text + "       </Fraction>"
            '--------------------------------------------
            Dim line = New String(16) {}
            line(1) = text
            line(0) = "<Line Name='Abc'>"
            line(3) = caption
            line(2) = "<Expression>"
            line(15) = expression
            line(16) = "</Line>"
            ' Record assembly is the same as in the other subs: caption in slot 3 and expression
            ' in slot 15, joined in index order.
            text = String.Concat(line)
            Formulas.Add(text)
        End Sub
        ''' <summary>
        ''' Produces the same markup as Add_FractionOneByTwoExtended, including the Str-formatted
        ''' denominator values and powers. The only difference is eight spaces written before the
        ''' symbol run, and none of the ByRef arguments is assigned.
        ''' </summary>
        Public Sub Add_FractionTwoByOneExtended(ByRef symbol As String, ByRef symbolSubscript As String, ByRef firstTerm As String, ByRef firstSubscript As String, ByRef firstSuperscript As String, ByRef secondTerm As String,
                                        ByRef secondSubscript As String, ByRef secondSuperscript As String, ByRef thirdTerm As String, ByRef thirdSubscript As String, ByRef thirdSuperscript As String, ByRef caption As String, ByRef expression As String,
                                        ByRef firstValue As Double, ByRef firstPower As Double, ByRef secondPower As Double, ByRef secondValue As Double, ByRef thirdPower As Double, ByRef thirdValue As Double)
            Dim text As String = "       <Fraction>" + vbCrLf
            '--------------------------------------
            text = text + "        <NumeratorMin>" + vbCrLf
            text = text + "         <Expression>"
            ' These leading spaces are outside the m:t element, so they fall between tags rather
            ' than in the symbol text.
            text = text + "        <m:r><m:t>" + symbol + "</m:t></m:r>"
            If symbolSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + symbolSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            '--------------------------------------------
            text = text + "         <m:r><m:t> </m:t></m:r>"
            text = text + "         <m:r><m:t>max</m:t></m:r>"
            text = text + "         <m:r><m:t> </m:t></m:r>"
            '----------------------------------
            '-----------------------------------------------
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' From here to the end of the numerator the fragments match the OneByTwo forms, so all
            ' four term layouts must be kept in step by hand.
            text = text + "          <m:r><m:t>" + firstTerm + "</m:t></m:r>"
            If firstSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + firstSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + firstSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '--------------------------------------
            text = text + " <m:r><m:t> </m:t></m:r>"
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            text = text + "          <m:r><m:t>" + secondTerm + "</m:t></m:r>"
            If secondSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + secondSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '----------------------------------
            '--------
            text = text + "          <m:r><m:t>" + thirdTerm + "</m:t></m:r>"
            If thirdSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + thirdSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </NumeratorMin>"
            '-------
            text = text + "        <Denominator>"
            text = text + "         <Expression>"
            '------------------------------------
            '-----------------------------------
            text = text + "<m:r><m:t>" + Str(firstValue) + "</m:t></m:r>"
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(firstPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            '-----------------------------------
            text = text + "        <m:r><m:t> </m:t></m:r>"
            text = text + "        <m:r><m:t>+</m:t></m:r>"
            text = text + "        <m:r><m:t> </m:t></m:r>"
            '--------------------------------------
            text = text + "<m:r><m:t>" + Str(secondValue) + "</m:t></m:r>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(secondPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            '--------------------------------------
            text = text + "<m:r><m:t>" + Str(thirdValue) + "</m:t></m:r>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + Str(thirdPower)
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </Denominator>"
            '--------------------------------------------
            text = text + "       </Fraction>"
            '--------------------------------------------
            Dim line = New String(16) {}
            ' The slot layout matches the other subs, so one parser can read records from any of
            ' them.
            line(1) = text
            line(0) = "<Line Name='Abc'>"
            line(3) = caption
            line(2) = "<Expression>"
            line(15) = expression
            line(16) = "</Line>"
            text = String.Concat(line)
            ' One Add per call, after the whole string is built.
            Formulas.Add(text)
        End Sub
        ''' <summary>
        ''' Writes the same numerator and the same record wrapper as Add_FractionOneByTwo, with the
        ''' symbol run indented like Add_FractionTwoByOneExtended. The denominator differs at its
        ''' second part, where the literal 2 is wrapped in sSup markup before the optional
        ''' secondSuperscript power.
        ''' </summary>
        Public Sub Add_FractionTwoByOne(ByRef symbol As String, ByRef symbolSubscript As String, ByRef firstTerm As String, ByRef firstSubscript As String, ByRef firstSuperscript As String, ByRef secondTerm As String,
                                       ByRef secondSubscript As String, ByRef secondSuperscript As String, ByRef thirdTerm As String, ByRef thirdSubscript As String, ByRef thirdSuperscript As String, ByRef caption As String, ByRef expression As String)
            Dim text As String = "       <Fraction>" + vbCrLf
            '--------------------------------------
            text = text + "        <NumeratorMin>" + vbCrLf
            text = text + "         <Expression>"
            ' The symbol run carries the same eight leading spaces as in
            ' Add_FractionTwoByOneExtended.
            text = text + "        <m:r><m:t>" + symbol + "</m:t></m:r>"
            If symbolSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + symbolSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            '--------------------------------------------
            text = text + "         <m:r><m:t> </m:t></m:r>"
            text = text + "         <m:r><m:t>max</m:t></m:r>"
            text = text + "         <m:r><m:t> </m:t></m:r>"
            '----------------------------------
            '-----------------------------------------------
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' firstTerm and its scripts are used only in the numerator, because the denominator
            ' here starts with the fixed 1.
            text = text + "          <m:r><m:t>" + firstTerm + "</m:t></m:r>"
            If firstSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + firstSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + firstSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '--------------------------------------
            text = text + " <m:r><m:t> </m:t></m:r>"
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' secondSuperscript is read twice, here for the second group's power and again for the
            ' power on the denominator's 2.
            text = text + "          <m:r><m:t>" + secondTerm + "</m:t></m:r>"
            If secondSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + secondSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '----------------------------------
            '--------
            text = text + "          <m:r><m:t>" + thirdTerm + "</m:t></m:r>"
            If thirdSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + thirdSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </NumeratorMin>"
            '-------
            text = text + "        <Denominator>"
            text = text + "         <Expression>"
            '------------------------------------
            text = text + "        <m:r><m:t>1</m:t></m:r>"
            '-----------------------------------
            text = text + "        <m:r><m:t> </m:t></m:r>"
            text = text + "        <m:r><m:t>+</m:t></m:r>"
            text = text + "        <m:r><m:t> </m:t></m:r>"
            '--------------------------------------
            text = text + "       <m:sSup>"
            text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>2"
            text = text + "</m:t></m:r>"
            ' With secondSuperscript "k", the 2 gets a following sSup holding k. With it empty,
            ' only the wrapped 2 and the closing fragment below are written.
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"

            '--------------------------------------
            text = text + "<m:r><m:t>3</m:t></m:r>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </Denominator>"
            '--------------------------------------------
            text = text + "       </Fraction>"
            '--------------------------------------------
            Dim line = New String(16) {}
            ' The record is assembled from caption and expression in the same slot order as in
            ' every other sub.
            line(1) = text
            line(0) = "<Line Name='Abc'>"
            line(3) = caption
            line(2) = "<Expression>"
            line(15) = expression
            line(16) = "</Line>"
            text = String.Concat(line)
            Formulas.Add(text)
        End Sub
        ''' <summary>
        ''' Builds the fraction exactly as Add_FractionTwoByOne does from symbol and the three
        ''' terms. The record's caption and trailing expression come from mergedCaption and
        ''' mergedExpression.
        ''' </summary>
        Public Sub Add_FractionTwoByOneMergeParameter(ByRef symbol As String, ByRef symbolSubscript As String, ByRef firstTerm As String, ByRef firstSubscript As String, ByRef firstSuperscript As String, ByRef secondTerm As String,
                                       ByRef secondSubscript As String, ByRef secondSuperscript As String, ByRef thirdTerm As String, ByRef thirdSubscript As String, ByRef thirdSuperscript As String, ByRef caption As String, ByRef expression As String, ByRef extraSubscript As String,
                                                      ByRef mergedCaption As String, ByRef mergedExpression As String)
            Dim text As String = "       <Fraction>" + vbCrLf
            '--------------------------------------
            text = text + "        <NumeratorMin>" + vbCrLf
            text = text + "         <Expression>"
            ' The numerator fragments from here on repeat Add_FractionTwoByOne, so a change to one
            ' should be mirrored in the other.
            text = text + "        <m:r><m:t>" + symbol + "</m:t></m:r>"
            If symbolSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + symbolSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            '--------------------------------------------
            text = text + "         <m:r><m:t> </m:t></m:r>"
            text = text + "         <m:r><m:t>max</m:t></m:r>"
            text = text + "         <m:r><m:t> </m:t></m:r>"
            '----------------------------------
            '-----------------------------------------------
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            text = text + "          <m:r><m:t>" + firstTerm + "</m:t></m:r>"
            If firstSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + firstSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If firstSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + firstSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '--------------------------------------
            text = text + " <m:r><m:t> </m:t></m:r>"
            text = text + "          <m:r><m:t>{</m:t></m:r>"
            ' The second group again feeds secondSuperscript into both the numerator and the power
            ' on the denominator's 2.
            text = text + "          <m:r><m:t>" + secondTerm + "</m:t></m:r>"
            If secondSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + secondSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         <m:r><m:t>}</m:t></m:r>"
            '----------------------------------
            '--------
            text = text + "          <m:r><m:t>" + thirdTerm + "</m:t></m:r>"
            If thirdSubscript <> "" Then
                text = text + "<m:sSub><m:sSubPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSubPr><m:e><m:r><m:t>"
                text = text + thirdSubscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSub>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </NumeratorMin>"
            '-------
            text = text + "        <Denominator>"
            text = text + "         <Expression>"
            '------------------------------------
            text = text + "        <m:r><m:t>1</m:t></m:r>"
            '-----------------------------------
            text = text + "        <m:r><m:t> </m:t></m:r>"
            text = text + "        <m:r><m:t>+</m:t></m:r>"
            text = text + "        <m:r><m:t> </m:t></m:r>"
            '--------------------------------------
            text = text + "       <m:sSup>"
            ' The same wrapped literal 2 as in Add_FractionTwoByOne, followed by the optional
            ' secondSuperscript block.
            text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>2"
            text = text + "</m:t></m:r>"
            If secondSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + secondSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"

            '--------------------------------------
            text = text + "<m:r><m:t>3</m:t></m:r>"
            If thirdSuperscript <> "" Then
                text = text + "<m:sSup><m:sSupPr><m:ctrlPr><m:rPr><m:sz m:val='15'/></m:rPr></m:ctrlPr></m:sSupPr><m:e><m:r><m:t>"
                text = text + thirdSuperscript
                text = text + "</m:t></m:r>"
            End If
            text = text + "         </m:e></m:sSup>"
            text = text + "         </m:Expression>"
            text = text + "       </Denominator>"
            '--------------------------------------------
            text = text + "       </Fraction>"
            '--------------------------------------------
            Dim line = New String(16) {}
            line(1) = text
            line(0) = "<Line Name='Abc'>"
            ' mergedCaption goes into slot 3, where the other subs put caption, so the output
            ' layout is unchanged.
            line(3) = mergedCaption
            line(2) = "<Expression>"
            ' mergedExpression goes into slot 15. For example, mergedCaption "M" and
            ' mergedExpression "X" end the record with "<Expression>MX</Line>".
            line(15) = mergedExpression
            line(16) = "</Line>"
            text = String.Concat(line)
            ' One entry is added to Formulas, as in every other sub in this class.
            Formulas.Add(text)
        End Sub
    End Class
    '---------------------------------------------------------------------
End Module
