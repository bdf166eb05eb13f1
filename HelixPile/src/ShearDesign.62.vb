' Builds five fixed piecewise curves as lists of GraphDrawing2.DataPoint, one per method, with
' every coordinate read by index from BinaryResources instead of written inline. The methods keep
' no fields and do not call one another. Each one makes a fresh list, computes one horizontal
' scale factor from the caller's ProjectInfo2, appends its points in a fixed order and returns the
' list. The scale factor multiplies X coordinates only, and every Y is used exactly as stored, so
' the unit settings stretch a curve sideways but never change its heights. Several resource
' indices are read by more than one method, so one stored value can appear in several curves.
Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Returns a new 50-point list on every call, so a caller may change or keep it without
        ''' affecting later calls. Each point after the first has X equal to a stored factor times
        ''' the length computed below, and Y read directly from the resource table. The argument is
        ''' only read, for UnitSystem and Span, and is never assigned, so passing it ByRef leaves
        ''' the caller's variable untouched here.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R240(ByRef unit As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            ' Points land in the order of the Add calls below and nothing sorts or deduplicates
            ' the list afterwards, so the list order is exactly the source order; two equal stored
            ' X factors would give two points at the same X.
            Dim temp As New List(Of GraphDrawing2.DataPoint)
            ' Starts from a stored base value. In the Else branch of the next line this base is
            ' multiplied by Span; the Then branch discards it.
            Dim length As Double = BinaryResources.GetDouble(241)
            ' Chooses the horizontal scale. When UnitSystem equals the stored integer at index 0,
            ' length becomes the fixed value at index 1893 and Span plays no part. Otherwise
            ' length = GetDouble(241) × Span, so each scaled X equals factor × GetDouble(241) ×
            ' Span. Doubling Span doubles every such X while Y stays put, a Span of zero collapses
            ' those points onto X = 0, and a negative Span flips their sign.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then length = BinaryResources.GetDouble(1893) Else length *= unit.Span

            ' The first point takes its X from index 8 without multiplying by length, so its X
            ' does not move when Span or the unit system changes; only the points after it are
            ' scaled.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(2119)})
            ' From here each point pairs an X factor at an even index with its Y at the next odd
            ' index, running in step from 2120/2121 up to 2214/2215; the first Y used index 2119.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2120) * length, .Y = BinaryResources.GetDouble(2121)})
            ' Index 2122 is also read as an X factor by EC2_TemperatureProfileSlab_R90, so editing
            ' that stored entry moves a point in both curves while their Y values stay separate.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2122) * length, .Y = BinaryResources.GetDouble(2123)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2124) * length, .Y = BinaryResources.GetDouble(2125)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2126) * length, .Y = BinaryResources.GetDouble(2127)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2128) * length, .Y = BinaryResources.GetDouble(2129)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2130) * length, .Y = BinaryResources.GetDouble(2131)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2132) * length, .Y = BinaryResources.GetDouble(2133)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2134) * length, .Y = BinaryResources.GetDouble(2135)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2136) * length, .Y = BinaryResources.GetDouble(2137)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2138) * length, .Y = BinaryResources.GetDouble(2139)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2140) * length, .Y = BinaryResources.GetDouble(2141)})
            ' Index 2142 is shared with EC2_TemperatureProfileSlab_R90 in the same way, and so are
            ' 2168 and 2178 further down. R90 scales them by the same length rule, so at a given
            ' Span both curves share these X positions.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2142) * length, .Y = BinaryResources.GetDouble(2143)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2144) * length, .Y = BinaryResources.GetDouble(2145)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2146) * length, .Y = BinaryResources.GetDouble(2147)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2148) * length, .Y = BinaryResources.GetDouble(2149)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2150) * length, .Y = BinaryResources.GetDouble(2151)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2152) * length, .Y = BinaryResources.GetDouble(2153)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2154) * length, .Y = BinaryResources.GetDouble(2155)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2156) * length, .Y = BinaryResources.GetDouble(2157)})
            ' Index 2158 is also read as an X factor by EC2_TemperatureProfileSlab_R60, so a
            ' change to that entry shifts a point in this curve and in the R60 curve.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2158) * length, .Y = BinaryResources.GetDouble(2159)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2160) * length, .Y = BinaryResources.GetDouble(2161)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2162) * length, .Y = BinaryResources.GetDouble(2163)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2164) * length, .Y = BinaryResources.GetDouble(2165)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2166) * length, .Y = BinaryResources.GetDouble(2167)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2168) * length, .Y = BinaryResources.GetDouble(2169)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2170) * length, .Y = BinaryResources.GetDouble(2171)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2172) * length, .Y = BinaryResources.GetDouble(2173)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2174) * length, .Y = BinaryResources.GetDouble(2175)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2176) * length, .Y = BinaryResources.GetDouble(2177)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2178) * length, .Y = BinaryResources.GetDouble(2179)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2180) * length, .Y = BinaryResources.GetDouble(2181)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2182) * length, .Y = BinaryResources.GetDouble(2183)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2184) * length, .Y = BinaryResources.GetDouble(2185)})
            ' The run of X indices 2186 to 2192 here, and 2200 to 2212 below, is reused point for
            ' point by EC2_TemperatureProfileSlab_R90, which pairs them with its own Y values from
            ' the 2490s and 2500s.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2186) * length, .Y = BinaryResources.GetDouble(2187)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2188) * length, .Y = BinaryResources.GetDouble(2189)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2190) * length, .Y = BinaryResources.GetDouble(2191)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2192) * length, .Y = BinaryResources.GetDouble(2193)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2194) * length, .Y = BinaryResources.GetDouble(2195)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2196) * length, .Y = BinaryResources.GetDouble(2197)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2198) * length, .Y = BinaryResources.GetDouble(2199)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2200) * length, .Y = BinaryResources.GetDouble(2201)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2202) * length, .Y = BinaryResources.GetDouble(2203)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2204) * length, .Y = BinaryResources.GetDouble(2205)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2206) * length, .Y = BinaryResources.GetDouble(2207)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2208) * length, .Y = BinaryResources.GetDouble(2209)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2210) * length, .Y = BinaryResources.GetDouble(2211)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2212) * length, .Y = BinaryResources.GetDouble(2213)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2214) * length, .Y = BinaryResources.GetDouble(2215)})
            ' The closing point takes X from index 88, the same index that ends every method in
            ' this module, so for the same unit settings all five curves finish at the same X; its
            ' Y from index 2216 is specific to this curve.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * length, .Y = BinaryResources.GetDouble(2216)})

            ' Nothing is cached, so each call reads every value from BinaryResources again and
            ' allocates a new list.
            Return temp
        End Function

        ''' <summary>
        ''' Same construction as the method above, with its own table: 52 points, X factors at even
        ''' indices 2218 to 2316, each followed by its Y at the next odd index, a first Y at 2217
        ''' and a closing Y at 2318. Only UnitSystem and Span are read from the argument.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R180(ByRef unit As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim temp As New List(Of GraphDrawing2.DataPoint)
            ' Same base value as in the other methods. The scale rule is repeated in all five
            ' methods, so a change to unit handling has to be made in each of them for the curves
            ' to scale alike.
            Dim length As Double = BinaryResources.GetDouble(241)
            ' As in every method here, the first branch ignores Span and the second multiplies the
            ' base by it. With a Span of zero in the second branch, every scaled point sits at X =
            ' 0 and only the unscaled first point stays apart.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then length = BinaryResources.GetDouble(1893) Else length *= unit.Span

            ' The first X comes unscaled from index 8, the same index and treatment as in the
            ' R240, R120 and R90 methods, so these four curves start at the same X whatever the
            ' unit settings.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(2217)})
            ' Pairs continue in lockstep from 2218/2219 to 2316/2317; inserting a point means
            ' adding a new Add line with its own indices, since nothing derives these indices from
            ' a counter.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2218) * length, .Y = BinaryResources.GetDouble(2219)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2220) * length, .Y = BinaryResources.GetDouble(2221)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2222) * length, .Y = BinaryResources.GetDouble(2223)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2224) * length, .Y = BinaryResources.GetDouble(2225)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2226) * length, .Y = BinaryResources.GetDouble(2227)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2228) * length, .Y = BinaryResources.GetDouble(2229)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2230) * length, .Y = BinaryResources.GetDouble(2231)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2232) * length, .Y = BinaryResources.GetDouble(2233)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2234) * length, .Y = BinaryResources.GetDouble(2235)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2236) * length, .Y = BinaryResources.GetDouble(2237)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2238) * length, .Y = BinaryResources.GetDouble(2239)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2240) * length, .Y = BinaryResources.GetDouble(2241)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2242) * length, .Y = BinaryResources.GetDouble(2243)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2244) * length, .Y = BinaryResources.GetDouble(2245)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2246) * length, .Y = BinaryResources.GetDouble(2247)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2248) * length, .Y = BinaryResources.GetDouble(2249)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2250) * length, .Y = BinaryResources.GetDouble(2251)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2252) * length, .Y = BinaryResources.GetDouble(2253)})
            ' Each X is scaled by the same length, so the ratio between any two scaled X values
            ' here equals the ratio of their stored factors, whichever branch set length.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2254) * length, .Y = BinaryResources.GetDouble(2255)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2256) * length, .Y = BinaryResources.GetDouble(2257)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2258) * length, .Y = BinaryResources.GetDouble(2259)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2260) * length, .Y = BinaryResources.GetDouble(2261)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2262) * length, .Y = BinaryResources.GetDouble(2263)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2264) * length, .Y = BinaryResources.GetDouble(2265)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2266) * length, .Y = BinaryResources.GetDouble(2267)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2268) * length, .Y = BinaryResources.GetDouble(2269)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2270) * length, .Y = BinaryResources.GetDouble(2271)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2272) * length, .Y = BinaryResources.GetDouble(2273)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2274) * length, .Y = BinaryResources.GetDouble(2275)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2276) * length, .Y = BinaryResources.GetDouble(2277)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2278) * length, .Y = BinaryResources.GetDouble(2279)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2280) * length, .Y = BinaryResources.GetDouble(2281)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2282) * length, .Y = BinaryResources.GetDouble(2283)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2284) * length, .Y = BinaryResources.GetDouble(2285)})
            ' Index 2286 is also read as an X factor by EC2_TemperatureProfileSlab_R120, so
            ' editing it moves a point in both curves.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2286) * length, .Y = BinaryResources.GetDouble(2287)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2288) * length, .Y = BinaryResources.GetDouble(2289)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2290) * length, .Y = BinaryResources.GetDouble(2291)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2292) * length, .Y = BinaryResources.GetDouble(2293)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2294) * length, .Y = BinaryResources.GetDouble(2295)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2296) * length, .Y = BinaryResources.GetDouble(2297)})
            ' Index 2298 is likewise shared with EC2_TemperatureProfileSlab_R120, which pairs it
            ' with its own Y at 2401.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2298) * length, .Y = BinaryResources.GetDouble(2299)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2300) * length, .Y = BinaryResources.GetDouble(2301)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2302) * length, .Y = BinaryResources.GetDouble(2303)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2304) * length, .Y = BinaryResources.GetDouble(2305)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2306) * length, .Y = BinaryResources.GetDouble(2307)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2308) * length, .Y = BinaryResources.GetDouble(2309)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2310) * length, .Y = BinaryResources.GetDouble(2311)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2312) * length, .Y = BinaryResources.GetDouble(2313)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2314) * length, .Y = BinaryResources.GetDouble(2315)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2316) * length, .Y = BinaryResources.GetDouble(2317)})
            ' Ends at the shared X from index 88, with this curve's own closing Y from index 2318.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * length, .Y = BinaryResources.GetDouble(2318)})

            ' A fresh list is returned each call; the caller owns it.
            Return temp
        End Function

        ''' <summary>
        ''' Builds a 53-point curve in the same manner. X and Y pairs run from 2320/2321 to
        ''' 2390/2391, then two X factors are borrowed from the R180 table, 2286 and 2298, each
        ''' paired with a new Y, with own pairs between and after them up to 2418/2419, and the
        ''' shared closing X at index 88 with Y 2420.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R120(ByRef unit As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim temp As New List(Of GraphDrawing2.DataPoint)
            Dim length As Double = BinaryResources.GetDouble(241)
            ' Uses the same scale rule as the other methods; in the second branch length =
            ' GetDouble(241) × Span, so a Span of 3 makes every scaled X here three times
            ' GetDouble(241) times its factor.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then length = BinaryResources.GetDouble(1893) Else length *= unit.Span

            ' Unscaled first X from index 8, as in three of the other methods; first Y from index
            ' 2319.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(2319)})
            ' Pairs go even X with odd Y from here, from 2320/2321 to 2390/2391, until the
            ' borrowed X further down breaks the pattern.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2320) * length, .Y = BinaryResources.GetDouble(2321)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2322) * length, .Y = BinaryResources.GetDouble(2323)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2324) * length, .Y = BinaryResources.GetDouble(2325)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2326) * length, .Y = BinaryResources.GetDouble(2327)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2328) * length, .Y = BinaryResources.GetDouble(2329)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2330) * length, .Y = BinaryResources.GetDouble(2331)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2332) * length, .Y = BinaryResources.GetDouble(2333)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2334) * length, .Y = BinaryResources.GetDouble(2335)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2336) * length, .Y = BinaryResources.GetDouble(2337)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2338) * length, .Y = BinaryResources.GetDouble(2339)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2340) * length, .Y = BinaryResources.GetDouble(2341)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2342) * length, .Y = BinaryResources.GetDouble(2343)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2344) * length, .Y = BinaryResources.GetDouble(2345)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2346) * length, .Y = BinaryResources.GetDouble(2347)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2348) * length, .Y = BinaryResources.GetDouble(2349)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2350) * length, .Y = BinaryResources.GetDouble(2351)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2352) * length, .Y = BinaryResources.GetDouble(2353)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2354) * length, .Y = BinaryResources.GetDouble(2355)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2356) * length, .Y = BinaryResources.GetDouble(2357)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2358) * length, .Y = BinaryResources.GetDouble(2359)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2360) * length, .Y = BinaryResources.GetDouble(2361)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2362) * length, .Y = BinaryResources.GetDouble(2363)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2364) * length, .Y = BinaryResources.GetDouble(2365)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2366) * length, .Y = BinaryResources.GetDouble(2367)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2368) * length, .Y = BinaryResources.GetDouble(2369)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2370) * length, .Y = BinaryResources.GetDouble(2371)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2372) * length, .Y = BinaryResources.GetDouble(2373)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2374) * length, .Y = BinaryResources.GetDouble(2375)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2376) * length, .Y = BinaryResources.GetDouble(2377)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2378) * length, .Y = BinaryResources.GetDouble(2379)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2380) * length, .Y = BinaryResources.GetDouble(2381)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2382) * length, .Y = BinaryResources.GetDouble(2383)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2384) * length, .Y = BinaryResources.GetDouble(2385)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2386) * length, .Y = BinaryResources.GetDouble(2387)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2388) * length, .Y = BinaryResources.GetDouble(2389)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2390) * length, .Y = BinaryResources.GetDouble(2391)})
            ' X reuses index 2286 from the R180 table while Y takes the next free index, 2392.
            ' This shifts the pairing, so the following own pairs start on odd indices (2393/2394
            ' onwards) instead of even ones.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2286) * length, .Y = BinaryResources.GetDouble(2392)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2393) * length, .Y = BinaryResources.GetDouble(2394)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2395) * length, .Y = BinaryResources.GetDouble(2396)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2397) * length, .Y = BinaryResources.GetDouble(2398)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2399) * length, .Y = BinaryResources.GetDouble(2400)})
            ' X reuses index 2298 from the R180 table and Y takes 2401; the pairs after it return
            ' to even X with odd Y (2402/2403 onwards).
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2298) * length, .Y = BinaryResources.GetDouble(2401)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2402) * length, .Y = BinaryResources.GetDouble(2403)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2404) * length, .Y = BinaryResources.GetDouble(2405)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2406) * length, .Y = BinaryResources.GetDouble(2407)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2408) * length, .Y = BinaryResources.GetDouble(2409)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2410) * length, .Y = BinaryResources.GetDouble(2411)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2412) * length, .Y = BinaryResources.GetDouble(2413)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2414) * length, .Y = BinaryResources.GetDouble(2415)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2416) * length, .Y = BinaryResources.GetDouble(2417)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2418) * length, .Y = BinaryResources.GetDouble(2419)})
            ' Same closing X index 88 as every other curve, with this curve's Y from index 2420.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * length, .Y = BinaryResources.GetDouble(2420)})

            ' Returns the 53 points in source order.
            Return temp
        End Function

        ''' <summary>
        ''' Builds a 53-point curve that mixes its own indices, 2421 to 2509, with many X factors
        ''' borrowed from the R240 table: 2122, 2142, 2168, 2178, 2186 to 2192 and 2200 to 2212. All
        ''' Y values are its own, so these points share X positions with the R240 curve but not
        ''' heights.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R90(ByRef unit As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim temp As New List(Of GraphDrawing2.DataPoint)
            Dim length As Double = BinaryResources.GetDouble(241)
            ' Same scale rule as the other methods; when the first branch is taken, Span has no
            ' effect on this curve either.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then length = BinaryResources.GetDouble(1893) Else length *= unit.Span

            ' Unscaled first X from index 8 with this curve's first Y from index 2421.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(2421)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2422) * length, .Y = BinaryResources.GetDouble(2423)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2424) * length, .Y = BinaryResources.GetDouble(2425)})
            ' X borrowed from the R240 table at index 2122, with its own Y at 2426; the own pair
            ' after it starts on an odd index, 2427/2428.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2122) * length, .Y = BinaryResources.GetDouble(2426)})
            ' Index 2427 is also read as an X factor by EC2_TemperatureProfileSlab_R60, so this
            ' entry is shared by two curves.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2427) * length, .Y = BinaryResources.GetDouble(2428)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2429) * length, .Y = BinaryResources.GetDouble(2430)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2431) * length, .Y = BinaryResources.GetDouble(2432)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2433) * length, .Y = BinaryResources.GetDouble(2434)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2435) * length, .Y = BinaryResources.GetDouble(2436)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2437) * length, .Y = BinaryResources.GetDouble(2438)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2439) * length, .Y = BinaryResources.GetDouble(2440)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2441) * length, .Y = BinaryResources.GetDouble(2442)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2443) * length, .Y = BinaryResources.GetDouble(2444)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2445) * length, .Y = BinaryResources.GetDouble(2446)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2447) * length, .Y = BinaryResources.GetDouble(2448)})
            ' X borrowed from the R240 table at index 2142 with its own Y at 2449; own pairs then
            ' resume at 2450/2451.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2142) * length, .Y = BinaryResources.GetDouble(2449)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2450) * length, .Y = BinaryResources.GetDouble(2451)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2452) * length, .Y = BinaryResources.GetDouble(2453)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2454) * length, .Y = BinaryResources.GetDouble(2455)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2456) * length, .Y = BinaryResources.GetDouble(2457)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2458) * length, .Y = BinaryResources.GetDouble(2459)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2460) * length, .Y = BinaryResources.GetDouble(2461)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2462) * length, .Y = BinaryResources.GetDouble(2463)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2464) * length, .Y = BinaryResources.GetDouble(2465)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2466) * length, .Y = BinaryResources.GetDouble(2467)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2468) * length, .Y = BinaryResources.GetDouble(2469)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2470) * length, .Y = BinaryResources.GetDouble(2471)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2472) * length, .Y = BinaryResources.GetDouble(2473)})
            ' X from the R240 table at index 2168, Y at 2474.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2168) * length, .Y = BinaryResources.GetDouble(2474)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2475) * length, .Y = BinaryResources.GetDouble(2476)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2477) * length, .Y = BinaryResources.GetDouble(2478)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2479) * length, .Y = BinaryResources.GetDouble(2480)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2481) * length, .Y = BinaryResources.GetDouble(2482)})
            ' X from the R240 table at index 2178, Y at 2483.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2178) * length, .Y = BinaryResources.GetDouble(2483)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2484) * length, .Y = BinaryResources.GetDouble(2485)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2486) * length, .Y = BinaryResources.GetDouble(2487)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2488) * length, .Y = BinaryResources.GetDouble(2489)})
            ' From here four consecutive X factors, 2186 to 2192, come from the R240 table, each
            ' with this curve's next Y (2490 to 2493), so no own X index is used for these points.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2186) * length, .Y = BinaryResources.GetDouble(2490)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2188) * length, .Y = BinaryResources.GetDouble(2491)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2190) * length, .Y = BinaryResources.GetDouble(2492)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2192) * length, .Y = BinaryResources.GetDouble(2493)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2494) * length, .Y = BinaryResources.GetDouble(2495)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2496) * length, .Y = BinaryResources.GetDouble(2497)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2498) * length, .Y = BinaryResources.GetDouble(2499)})
            ' Another borrowed run, X indices 2200 to 2212 from the R240 table, paired with own Y
            ' values 2500 to 2506; a change to any of those X entries moves the matching point in
            ' both curves.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2200) * length, .Y = BinaryResources.GetDouble(2500)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2202) * length, .Y = BinaryResources.GetDouble(2501)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2204) * length, .Y = BinaryResources.GetDouble(2502)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2206) * length, .Y = BinaryResources.GetDouble(2503)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2208) * length, .Y = BinaryResources.GetDouble(2504)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2210) * length, .Y = BinaryResources.GetDouble(2505)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2212) * length, .Y = BinaryResources.GetDouble(2506)})
            ' The last own pair, 2507/2508, before the shared closing point.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2507) * length, .Y = BinaryResources.GetDouble(2508)})
            ' Closing X from index 88, shared by all five methods; Y from 2509.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * length, .Y = BinaryResources.GetDouble(2509)})

            ' Returns the 53 points in insertion order.
            Return temp
        End Function

        ''' <summary>
        ''' Builds a 54-point curve, the longest in this module, mostly from its own pairs between
        ''' 2510 and 2611. It also borrows X index 2427 from the R90 table, 2158 from the R240 table
        ''' and 844 from outside the 2xxx block used here.
        ''' </summary>
        Public Function EC2_TemperatureProfileSlab_R60(ByRef unit As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim temp As New List(Of GraphDrawing2.DataPoint)
            Dim length As Double = BinaryResources.GetDouble(241)
            ' Same scale rule as the other four methods: either a fixed length from index 1893, or
            ' GetDouble(241) × Span.
            If unit.UnitSystem = BinaryResources.GetInt(0) Then length = BinaryResources.GetDouble(1893) Else length *= unit.Span

            ' Unlike the other four methods, the first X here is also multiplied by length, so the
            ' starting X of this curve follows Span and the unit system in the same way as its
            ' later points.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8) * length, .Y = BinaryResources.GetDouble(2510)})
            ' Own pairs run from 2511/2512 onwards, odd X with even Y, until the borrowed X
            ' indices further down.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2511) * length, .Y = BinaryResources.GetDouble(2512)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2513) * length, .Y = BinaryResources.GetDouble(2514)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2515) * length, .Y = BinaryResources.GetDouble(2516)})
            ' X reads index 2427, also used by EC2_TemperatureProfileSlab_R90, paired with this
            ' curve's own Y at 2517.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2427) * length, .Y = BinaryResources.GetDouble(2517)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2518) * length, .Y = BinaryResources.GetDouble(2519)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2520) * length, .Y = BinaryResources.GetDouble(2521)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2522) * length, .Y = BinaryResources.GetDouble(2523)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2524) * length, .Y = BinaryResources.GetDouble(2525)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2526) * length, .Y = BinaryResources.GetDouble(2527)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2528) * length, .Y = BinaryResources.GetDouble(2529)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2530) * length, .Y = BinaryResources.GetDouble(2531)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2532) * length, .Y = BinaryResources.GetDouble(2533)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2534) * length, .Y = BinaryResources.GetDouble(2535)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2536) * length, .Y = BinaryResources.GetDouble(2537)})
            ' X reads index 844, outside the contiguous range this method otherwise uses, with Y
            ' at 2538; the own pairs then resume at 2539/2540.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(844) * length, .Y = BinaryResources.GetDouble(2538)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2539) * length, .Y = BinaryResources.GetDouble(2540)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2541) * length, .Y = BinaryResources.GetDouble(2542)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2543) * length, .Y = BinaryResources.GetDouble(2544)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2545) * length, .Y = BinaryResources.GetDouble(2546)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2547) * length, .Y = BinaryResources.GetDouble(2548)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2549) * length, .Y = BinaryResources.GetDouble(2550)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2551) * length, .Y = BinaryResources.GetDouble(2552)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2553) * length, .Y = BinaryResources.GetDouble(2554)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2555) * length, .Y = BinaryResources.GetDouble(2556)})
            ' X reads index 2158, shared with EC2_TemperatureProfileSlab_R240, with this curve's Y
            ' at 2557.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2158) * length, .Y = BinaryResources.GetDouble(2557)})
            ' Own pairs from here run without further borrowing, from 2558/2559 to 2610/2611.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2558) * length, .Y = BinaryResources.GetDouble(2559)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2560) * length, .Y = BinaryResources.GetDouble(2561)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2562) * length, .Y = BinaryResources.GetDouble(2563)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2564) * length, .Y = BinaryResources.GetDouble(2565)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2566) * length, .Y = BinaryResources.GetDouble(2567)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2568) * length, .Y = BinaryResources.GetDouble(2569)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2570) * length, .Y = BinaryResources.GetDouble(2571)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2572) * length, .Y = BinaryResources.GetDouble(2573)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2574) * length, .Y = BinaryResources.GetDouble(2575)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2576) * length, .Y = BinaryResources.GetDouble(2577)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2578) * length, .Y = BinaryResources.GetDouble(2579)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2580) * length, .Y = BinaryResources.GetDouble(2581)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2582) * length, .Y = BinaryResources.GetDouble(2583)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2584) * length, .Y = BinaryResources.GetDouble(2585)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2586) * length, .Y = BinaryResources.GetDouble(2587)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2588) * length, .Y = BinaryResources.GetDouble(2589)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2590) * length, .Y = BinaryResources.GetDouble(2591)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2592) * length, .Y = BinaryResources.GetDouble(2593)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2594) * length, .Y = BinaryResources.GetDouble(2595)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2596) * length, .Y = BinaryResources.GetDouble(2597)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2598) * length, .Y = BinaryResources.GetDouble(2599)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2600) * length, .Y = BinaryResources.GetDouble(2601)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2602) * length, .Y = BinaryResources.GetDouble(2603)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2604) * length, .Y = BinaryResources.GetDouble(2605)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2606) * length, .Y = BinaryResources.GetDouble(2607)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2608) * length, .Y = BinaryResources.GetDouble(2609)})
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(2610) * length, .Y = BinaryResources.GetDouble(2611)})
            ' Shared closing X from index 88, scaled like every other point in this method, with Y
            ' from 2612.
            temp.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(88) * length, .Y = BinaryResources.GetDouble(2612)})

            ' Returns a new 54-point list; like the other methods, it keeps no reference to it.
            Return temp
        End Function

    End Class

End Module
