Imports System.Math
Imports DevExpress.XtraEditors

Partial Module SteelDesignChecks
    Partial Class BeamChecker


        '//Return Pc based on LamdaEff for Section under Compression ( for curve B )

        Private Function BS5950_Return_pc_from_Lamda_Curve_B(ByRef fy As Double, ByRef LamdaEff As Double) As Double
            ' This starting value is also the fallback. If fy matches none of the grades below, no
            ' polynomial runs and the function returns fy whatever the slenderness, with no
            ' buckling reduction.
            Dim Pc As Double = fy
            ' The slenderness is copied to a local, and only the copy is used in the terms. This
            ' keeps the ByRef argument from being touched by any edit inside the cases.
            Dim LamdaEff_C As Double = LamdaEff

            ' Select Case compares doubles for exact equality, so fy must equal a grade value
            ' exactly. A value such as a computed yield strength that differs in the last bits
            ' falls through to the fallback above. The cases are checked in order and the first
            ' match wins, so if two grade entries were equal, the later one could never run.
            Select Case fy

                ' Each grade uses a block of seven consecutive coefficient entries: five power
                ' terms, one linear term and a constant. For curve B the blocks start at 1277 and
                ' step by 7. The third grade (669) therefore uses 1277 + 2*7 = 1291 through 1297.
                Case BinaryResources.GetDouble(1017)
                    ' The exponents come from the same five shared entries (92, 60, 15, 43, 11)
                    ' for every grade and curve. Only the coefficients differ between cases. Term
                    ' signs are fixed by the operators written here, so changing a coefficient
                    ' entry's sign or an operator has to be done with the other in mind.
                    Pc = BinaryResources.GetDouble(1277) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1278) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1279) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1280) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1281) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1282) * LamdaEff_C + BinaryResources.GetDouble(1283)

                ' This case keeps the same seven-term layout, with coefficients 1284 to 1290, one
                ' block of seven after the first grade.
                Case BinaryResources.GetDouble(1063)
                    ' A worked case at LamdaEff_C = 0: the linear term drops out. If the five
                    ' shared exponent entries are all positive, every power term is 0 too, so Pc
                    ' becomes entry 1290 before the cap. An exponent entry of exactly 0 would
                    ' instead give Math.Pow(0, 0) = 1 and add that term's coefficient.
                    Pc = BinaryResources.GetDouble(1284) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1285) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1286) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1287) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1288) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1289) * LamdaEff_C + BinaryResources.GetDouble(1290)

                ' The block follows this case's position in the list, not its label's entry
                ' number. Label 669 is lower than 1017, yet this case is third, so it takes the
                ' third block.
                Case BinaryResources.GetDouble(669)
                    ' Each formula reads twelve entries from BinaryResources on every call: seven
                    ' coefficients and the five shared exponents. Nothing is cached in this
                    ' function, so repeated calls repeat every lookup.
                    Pc = BinaryResources.GetDouble(1291) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1292) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1293) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1294) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1295) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1296) * LamdaEff_C + BinaryResources.GetDouble(1297)

                ' Fourth grade: 1277 + 3*7 = 1298, running to 1304.
                Case BinaryResources.GetDouble(1078)
                    ' If LamdaEff_C is negative, Math.Pow returns NaN for any exponent entry that
                    ' is not a whole number. A single NaN term makes the whole sum NaN, and that
                    ' NaN then passes through the cap unchanged.
                    Pc = BinaryResources.GetDouble(1298) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1299) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1300) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1301) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1302) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1303) * LamdaEff_C + BinaryResources.GetDouble(1304)

                ' Fifth grade: block 1305 to 1311.
                Case BinaryResources.GetDouble(1045)
                    ' Each offset in the block has a fixed role. Offsets +0 to +4 pair with
                    ' exponent entries 92, 60, 15, 43 and 11, +5 is the linear factor and +6 is
                    ' the constant. Here that gives 1305 to 1309 for the power terms, then 1310
                    ' and 1311.
                    Pc = BinaryResources.GetDouble(1305) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1306) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1307) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1308) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1309) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1310) * LamdaEff_C + BinaryResources.GetDouble(1311)

                ' Sixth grade: 1277 + 5*7 = 1312.
                Case BinaryResources.GetDouble(1093)
                    ' Select Case evaluates its labels one at a time until one matches. By the
                    ' time this formula runs, six GetDouble reads have already been spent on
                    ' labels, counting this one.
                    Pc = BinaryResources.GetDouble(1312) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1313) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1314) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1315) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1316) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1317) * LamdaEff_C + BinaryResources.GetDouble(1318)

                ' Seventh grade: block 1319 to 1325.
                Case BinaryResources.GetDouble(1101)
                    ' Slenderness is not clamped before this line, so the higher powers can grow
                    ' quickly with large input. The closing Math.Min only limits the result from
                    ' above, so a polynomial value below zero comes back as it is.
                    Pc = BinaryResources.GetDouble(1319) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1320) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1321) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1322) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1323) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1324) * LamdaEff_C + BinaryResources.GetDouble(1325)

                ' Eighth grade: 1277 + 7*7 = 1326.
                Case BinaryResources.GetDouble(1109)
                    ' Entry 1328 is multiplied and then subtracted, because the minus sign is
                    ' written in this line. A negative value stored there would therefore act as
                    ' an added term.
                    Pc = BinaryResources.GetDouble(1326) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1327) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1328) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1329) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1330) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1331) * LamdaEff_C + BinaryResources.GetDouble(1332)

                ' Ninth grade: block 1333 to 1339.
                Case BinaryResources.GetDouble(1117)
                    ' Trace for this grade: if the polynomial gives 120 and fy is 100, the cap
                    ' returns 100. If the polynomial gives 80, Pc stays 80.
                    Pc = BinaryResources.GetDouble(1333) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1334) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1335) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1336) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1337) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1338) * LamdaEff_C + BinaryResources.GetDouble(1339)

                ' Tenth grade: 1277 + 9*7 = 1340, ending at 1346, just before the eleventh grade's
                ' 1347.
                Case BinaryResources.GetDouble(1125)
                    ' A worked case at LamdaEff_C = 1: Math.Pow(1, x) is 1 for any exponent. Pc is
                    ' then entry 1340 + 1341 - 1342 + 1343 - 1344 + 1345 + 1346, with the linear
                    ' entry added as in all curve B cases.
                    Pc = BinaryResources.GetDouble(1340) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1341) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1342) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1343) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1344) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1345) * LamdaEff_C + BinaryResources.GetDouble(1346)

                ' This is the eleventh grade, so its coefficient block starts at 1277 + 10*7 =
                ' 1347.
                Case BinaryResources.GetDouble(674)
                    ' The two subtracted power terms use entries 1349 and 1351, the third and
                    ' fifth of this block. They pair with exponent entries 15 and 11.
                    Pc = BinaryResources.GetDouble(1347) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1348) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1349) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1350) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1351) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1352) * LamdaEff_C + BinaryResources.GetDouble(1353)

                ' Twelfth grade: 1277 + 11*7 = 1354.
                Case BinaryResources.GetDouble(1140)
                    ' Reaching this formula costs twelve label reads plus the formula's own
                    ' twelve. The late grades in the list therefore do the most lookups per call.
                    Pc = BinaryResources.GetDouble(1354) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1355) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1356) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1357) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1358) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1359) * LamdaEff_C + BinaryResources.GetDouble(1360)

                ' Thirteenth grade: block 1361 to 1367.
                Case BinaryResources.GetDouble(1148)
                    Pc = BinaryResources.GetDouble(1361) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1362) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1363) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1364) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1365) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1366) * LamdaEff_C + BinaryResources.GetDouble(1367)

                ' Fourteenth grade: 1277 + 13*7 = 1368.
                Case BinaryResources.GetDouble(1156)
                    ' The constant entry 1374 is the only term that does not scale with
                    ' LamdaEff_C. It sets the value the formula starts from before the slenderness
                    ' terms shift it.
                    Pc = BinaryResources.GetDouble(1368) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1369) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1370) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1371) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1372) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1373) * LamdaEff_C + BinaryResources.GetDouble(1374)

                ' This is the last label, and the Select has no Case Else. An fy equal to none of
                ' the fifteen labels leaves the Select with Pc still holding its starting value.
                Case BinaryResources.GetDouble(1164)
                    ' This is the last of fifteen grades: 1277 + 14*7 = 1375 through 1381. Curve
                    ' C's blocks begin straight after, at 1382.
                    Pc = BinaryResources.GetDouble(1375) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1376) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1377) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1378) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1379) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1380) * LamdaEff_C + BinaryResources.GetDouble(1381)

            End Select

            ' The polynomial fit can come out above the yield strength, for example at low
            ' slenderness. The cap keeps the result at or below fy. If LamdaEff is NaN, or
            ' Math.Pow gives NaN, the polynomial is NaN and Math.Min returns NaN, not fy.
            Pc = Math.Min(fy, Pc)

            ' The result is at most fy unless it is NaN. Neither ByRef parameter is assigned
            ' anywhere in this function, so the caller's fy and LamdaEff come back unchanged.
            Return Pc

        End Function


        '//Return Pc based on LamdaEff for Section under Compression ( for curve C )
        Private Function BS5950_Return_pc_from_Lamda_Curve_C(ByRef fy As Double, ByRef LamdaEff As Double) As Double
            ' Fallback for an fy that matches no grade: the result is fy with no reduction for
            ' slenderness.
            Dim Pc As Double = fy
            ' As in the curve B function, every term reads this copy. Whichever formula runs reads
            ' it six times: once in each of the five Math.Pow calls and once in the linear term.
            Dim LamdaEff_C As Double = LamdaEff

            ' The grade list and its order are the same as curve B's. A grade added to one curve
            ' and not the others makes those curves return fy for it.
            Select Case fy

                ' Curve C's blocks start at 1382 = 1277 + 15*7, right after curve B's fifteen
                ' blocks. Each block again holds seven entries, and the exponents use the same
                ' shared entries as curve B.
                Case BinaryResources.GetDouble(1017)
                    ' The operators are the same as curve B's: the second, fourth and linear terms
                    ' are added, and the third and fifth are subtracted.
                    Pc = BinaryResources.GetDouble(1382) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1383) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1384) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1385) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1386) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1387) * LamdaEff_C + BinaryResources.GetDouble(1388)

                ' Second grade for curve C: 1382 + 7 = 1389, through 1395.
                Case BinaryResources.GetDouble(1063)
                    ' This case shares its fy label with curve B's second case, and both use the
                    ' same exponents. For a given fy and slenderness, the B and C results
                    ' therefore differ only through their coefficient blocks.
                    Pc = BinaryResources.GetDouble(1389) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1390) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1391) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1392) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1393) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1394) * LamdaEff_C + BinaryResources.GetDouble(1395)

                ' Third grade: 1382 + 2*7 = 1396. Its position again decides the block, whatever
                ' label 669's entry number is.
                Case BinaryResources.GetDouble(669)
                    ' At LamdaEff_C = 0, if all five exponent entries are positive, every term but
                    ' the constant is zero. Pc then becomes entry 1402, before the cap against fy.
                    Pc = BinaryResources.GetDouble(1396) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1397) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1398) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1399) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1400) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1401) * LamdaEff_C + BinaryResources.GetDouble(1402)

                ' Fourth grade: block 1403 to 1409.
                Case BinaryResources.GetDouble(1078)
                    ' A negative LamdaEff_C can give NaN here, the same way as in curve B. The
                    ' Math.Min below does not turn that NaN back into fy.
                    Pc = BinaryResources.GetDouble(1403) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1404) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1405) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1406) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1407) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1408) * LamdaEff_C + BinaryResources.GetDouble(1409)

                ' Fifth grade: 1382 + 4*7 = 1410.
                Case BinaryResources.GetDouble(1045)
                    Pc = BinaryResources.GetDouble(1410) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1411) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1412) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1413) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1414) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1415) * LamdaEff_C + BinaryResources.GetDouble(1416)

                ' Sixth grade: block 1417 to 1423.
                Case BinaryResources.GetDouble(1093)
                    Pc = BinaryResources.GetDouble(1417) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1418) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1419) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1420) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1421) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1422) * LamdaEff_C + BinaryResources.GetDouble(1423)

                ' Seventh grade: 1382 + 6*7 = 1424.
                Case BinaryResources.GetDouble(1101)
                    Pc = BinaryResources.GetDouble(1424) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1425) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1426) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1427) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1428) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1429) * LamdaEff_C + BinaryResources.GetDouble(1430)

                ' Eighth grade: block 1431 to 1437.
                Case BinaryResources.GetDouble(1109)
                    Pc = BinaryResources.GetDouble(1431) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1432) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1433) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1434) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1435) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1436) * LamdaEff_C + BinaryResources.GetDouble(1437)

                ' Ninth grade: 1382 + 8*7 = 1438.
                Case BinaryResources.GetDouble(1117)
                    ' At LamdaEff_C = 1 every power is 1. Pc becomes entry 1438 + 1439 - 1440 +
                    ' 1441 - 1442 + 1443 + 1444.
                    Pc = BinaryResources.GetDouble(1438) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1439) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1440) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1441) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1442) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1443) * LamdaEff_C + BinaryResources.GetDouble(1444)

                ' Tenth grade: block 1445 to 1451.
                Case BinaryResources.GetDouble(1125)
                    Pc = BinaryResources.GetDouble(1445) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1446) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1447) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1448) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1449) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1450) * LamdaEff_C + BinaryResources.GetDouble(1451)

                ' Eleventh grade for curve C: 1382 + 10*7 = 1452.
                Case BinaryResources.GetDouble(674)
                    Pc = BinaryResources.GetDouble(1452) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1453) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1454) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1455) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1456) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1457) * LamdaEff_C + BinaryResources.GetDouble(1458)

                ' Twelfth grade: 1382 + 11*7 = 1459.
                Case BinaryResources.GetDouble(1140)
                    Pc = BinaryResources.GetDouble(1459) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1460) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1461) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1462) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1463) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1464) * LamdaEff_C + BinaryResources.GetDouble(1465)

                ' Thirteenth grade: block 1466 to 1472.
                Case BinaryResources.GetDouble(1148)
                    Pc = BinaryResources.GetDouble(1466) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1467) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1468) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1469) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1470) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1471) * LamdaEff_C + BinaryResources.GetDouble(1472)

                ' Fourteenth grade: 1382 + 13*7 = 1473.
                Case BinaryResources.GetDouble(1156)
                    Pc = BinaryResources.GetDouble(1473) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1474) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1475) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1476) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1477) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1478) * LamdaEff_C + BinaryResources.GetDouble(1479)

                ' This is the last label. Without a Case Else, an unmatched fy keeps Pc at fy for
                ' curve C as well.
                Case BinaryResources.GetDouble(1164)
                    ' Last grade for curve C: 1382 + 14*7 = 1480 through 1486. Curve D's blocks
                    ' begin at 1487.
                    Pc = BinaryResources.GetDouble(1480) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1481) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1482) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1483) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1484) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1485) * LamdaEff_C + BinaryResources.GetDouble(1486)

            End Select

            ' Caps the fitted value at the yield strength. A NaN slenderness still gives NaN here.
            Pc = Math.Min(fy, Pc)

            ' The return works as in curve B: a value no greater than fy, or NaN when a term was
            ' NaN. Neither argument is changed for the caller.
            Return Pc

        End Function

        '//Return Pc based on LamdaEff for Section under Compression ( for curve D )

        Private Function BS5950_Return_pc_from_Lamda_Curve_D(ByRef fy As Double, ByRef LamdaEff As Double) As Double
            ' Fallback for an fy that matches no grade: the result is fy, with no reduction for
            ' slenderness.
            Dim Pc As Double = fy
            ' This copy is read by every term of the chosen formula. The ByRef slenderness
            ' argument itself is never assigned.
            Dim LamdaEff_C As Double = LamdaEff

            ' The grade list and order match curves B and C. All three Select blocks must stay in
            ' step.
            Select Case fy

                ' Curve D's blocks start at 1487 = 1382 + 15*7 and step by 7 per grade.
                Case BinaryResources.GetDouble(1017)
                    ' Unlike curves B and C, the linear term here is subtracted. A line copied
                    ' between curves must keep the sign its own curve uses, or the wrong curve
                    ' shape results.
                    Pc = BinaryResources.GetDouble(1487) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1488) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1489) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1490) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1491) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1492) * LamdaEff_C + BinaryResources.GetDouble(1493)

                ' Second grade for curve D: 1487 + 7 = 1494, through 1500. As in every curve D
                ' case, the linear entry, 1499 here, is subtracted.
                Case BinaryResources.GetDouble(1063)
                    ' At LamdaEff_C = 1, Pc becomes entry 1494 + 1495 - 1496 + 1497 - 1498 - 1499
                    ' + 1500. The curve B and C formulas add their linear entry at this point, so
                    ' copying a line between curves changes the result at this slenderness.
                    Pc = BinaryResources.GetDouble(1494) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1495) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1496) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1497) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1498) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1499) * LamdaEff_C + BinaryResources.GetDouble(1500)

                ' Third grade: 1487 + 2*7 = 1501.
                Case BinaryResources.GetDouble(669)
                    Pc = BinaryResources.GetDouble(1501) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1502) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1503) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1504) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1505) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1506) * LamdaEff_C + BinaryResources.GetDouble(1507)

                ' Fourth grade: 1487 + 3*7 = 1508.
                Case BinaryResources.GetDouble(1078)
                    Pc = BinaryResources.GetDouble(1508) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1509) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1510) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1511) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1512) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1513) * LamdaEff_C + BinaryResources.GetDouble(1514)

                ' Fifth grade: block 1515 to 1521.
                Case BinaryResources.GetDouble(1045)
                    Pc = BinaryResources.GetDouble(1515) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1516) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1517) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1518) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1519) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1520) * LamdaEff_C + BinaryResources.GetDouble(1521)

                ' Sixth grade: 1487 + 5*7 = 1522.
                Case BinaryResources.GetDouble(1093)
                    Pc = BinaryResources.GetDouble(1522) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1523) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1524) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1525) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1526) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1527) * LamdaEff_C + BinaryResources.GetDouble(1528)

                ' Seventh grade: block 1529 to 1535.
                Case BinaryResources.GetDouble(1101)
                    Pc = BinaryResources.GetDouble(1529) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1530) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1531) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1532) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1533) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1534) * LamdaEff_C + BinaryResources.GetDouble(1535)

                ' Eighth grade: 1487 + 7*7 = 1536.
                Case BinaryResources.GetDouble(1109)
                    ' The subtracted entries here are 1538, 1540 and 1541: the third and fifth
                    ' power terms and the linear factor. That makes three minus signs in each
                    ' curve D formula, against two in curves B and C.
                    Pc = BinaryResources.GetDouble(1536) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1537) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1538) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1539) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1540) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1541) * LamdaEff_C + BinaryResources.GetDouble(1542)

                ' Ninth grade: block 1543 to 1549.
                Case BinaryResources.GetDouble(1117)
                    Pc = BinaryResources.GetDouble(1543) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1544) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1545) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1546) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1547) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1548) * LamdaEff_C + BinaryResources.GetDouble(1549)

                ' Tenth grade: 1487 + 9*7 = 1550.
                Case BinaryResources.GetDouble(1125)
                    Pc = BinaryResources.GetDouble(1550) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1551) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1552) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1553) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1554) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1555) * LamdaEff_C + BinaryResources.GetDouble(1556)

                ' Eleventh grade for curve D: 1487 + 10*7 = 1557.
                Case BinaryResources.GetDouble(674)
                    Pc = BinaryResources.GetDouble(1557) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1558) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1559) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1560) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1561) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1562) * LamdaEff_C + BinaryResources.GetDouble(1563)

                ' Twelfth grade: block 1564 to 1570.
                Case BinaryResources.GetDouble(1140)
                    Pc = BinaryResources.GetDouble(1564) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1565) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1566) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1567) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1568) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1569) * LamdaEff_C + BinaryResources.GetDouble(1570)

                ' Thirteenth grade: 1487 + 12*7 = 1571.
                Case BinaryResources.GetDouble(1148)
                    Pc = BinaryResources.GetDouble(1571) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1572) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1573) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1574) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1575) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1576) * LamdaEff_C + BinaryResources.GetDouble(1577)

                ' Fourteenth grade: block 1578 to 1584.
                Case BinaryResources.GetDouble(1156)
                    ' At LamdaEff_C = 0, if the exponent entries are positive, only the constant
                    ' entry 1584 remains. The subtracted linear term is zero there, so this
                    ' curve's sign difference has no effect at that point.
                    Pc = BinaryResources.GetDouble(1578) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1579) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1580) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1581) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1582) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1583) * LamdaEff_C + BinaryResources.GetDouble(1584)

                Case BinaryResources.GetDouble(1164)
                    ' Last grade for curve D: 1487 + 14*7 = 1585 through 1591. All three curves
                    ' together use 3*15*7 = 315 coefficient entries, from 1277 to 1591.
                    Pc = BinaryResources.GetDouble(1585) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1586) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1587) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1588) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1589) * Math.Pow(LamdaEff_C, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1590) * LamdaEff_C + BinaryResources.GetDouble(1591)

            End Select

            ' Caps the fitted value at the yield strength. A NaN slenderness still gives NaN here.
            Pc = Math.Min(fy, Pc)

            ' The returned value is capped at fy unless it is NaN. An fy matching none of the
            ' fifteen labels returns fy itself, for every slenderness value.
            Return Pc

        End Function

    End Class
End Module
