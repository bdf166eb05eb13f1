' Maps section names from one naming set to another through the shared dictionary _lookup. The
' static constructor fills it once, from pairs of strings produced by TextDecoder.Decode.
' ConvertToImperial normalizes its input and then does an exact key lookup, returning Nothing when
' there is no match or any exception occurs. The two list methods return new lists built from the
' keys or the values. The runtime runs the static constructor before any shared member is first
' used, so callers need no set-up call.
Partial Friend Module SectionPropertyQueries

	Partial Public Class ImperialUnitConverter

		''' <summary>
		''' Static constructor to initialize the section mappings
		''' </summary>
		Shared Sub New()
			' Each Add pairs one decoded key with one decoded value. Dictionary.Add throws on a
			' repeated key, which would make type initialization fail, and every later use of the
			' class would then throw TypeInitializationException.
			_lookup = New Dictionary(Of String, String)
			_lookup.Add(TextDecoder.Decode("35001C41-4C00-478E-BD70-629A08FE72EF", 58491), TextDecoder.Decode("A3EE0F6A-35AD-46EB-AA55-0DA466C54FF5", 60750))
			_lookup.Add(TextDecoder.Decode("F0791BE5-179E-46CA-AB9C-BFBEE73635AD", 63617), TextDecoder.Decode("D1BA9B8F-57E0-482C-9134-FD13B5BBC3C1", 59685))
			_lookup.Add(TextDecoder.Decode("F8EE4E6B-C7A2-4C38-B083-F0399BE03BAF", 62112), TextDecoder.Decode("414CA430-242A-47F4-A06E-12BA619609E6", 63001))
			_lookup.Add(TextDecoder.Decode("35F4CABD-3074-4D4E-8D8A-7A396AA0F783", 61361), TextDecoder.Decode("40511C25-E7AD-4C90-9FBF-7CEAC3885AFF", 61403))
			_lookup.Add(TextDecoder.Decode("35F179ED-C30B-495D-8AD4-64EC42D04381", 63329), TextDecoder.Decode("A20EDCC9-9075-4577-BC25-B4CEC720E7DC", 63442))
			_lookup.Add(TextDecoder.Decode("28CFE44C-7BDF-46CE-AA60-B51B92796D98", 63350), TextDecoder.Decode("E3AD126D-8425-414D-96EC-9D328D337D07", 62018))
			_lookup.Add(TextDecoder.Decode("B7DD54F0-6562-491F-8BF5-4E052C039A37", 62496), TextDecoder.Decode("26579C63-0DBE-478F-8908-DEB081FDDADC", 59595))
			_lookup.Add(TextDecoder.Decode("07A99F67-247E-4C5B-8180-2F612BE992C8", 62583), TextDecoder.Decode("E4C2C94E-07C7-44AF-9166-499285ABDFA3", 59705))
			_lookup.Add(TextDecoder.Decode("38FE2F14-7DA3-4BCA-A564-9F18A864A2DE", 61402), TextDecoder.Decode("067C92E9-2081-4A6C-9214-16428369B488", 63382))
			_lookup.Add(TextDecoder.Decode("0D355AF5-D633-4D24-A49E-99162880886B", 62680), TextDecoder.Decode("E0C3C494-30E9-49C1-95E5-30F42EF64FAE", 59679))
			_lookup.Add(TextDecoder.Decode("437D24E1-F9E4-4AF4-A7D3-A2C5D3F33BFF", 58168), TextDecoder.Decode("1A4AB10F-ABCF-42EF-AD56-AD05C8BE411C", 63720))
			_lookup.Add(TextDecoder.Decode("D15916B7-80BD-4BF5-BD9B-E0D89B374FD9", 59035), TextDecoder.Decode("0D95AA14-AB88-45EE-ADAD-D0E29DFFCB12", 61560))
			_lookup.Add(TextDecoder.Decode("9C7A12E5-6853-4AA3-87C3-D9D7F30F8D15", 62299), TextDecoder.Decode("A63521F3-E160-402F-A26C-E57AC3FADBB3", 59378))
			_lookup.Add(TextDecoder.Decode("07D68A43-1DAE-4CE2-B6E1-DD967E790320", 62283), TextDecoder.Decode("7D361CFC-5B3F-4F31-9D3E-BFC93D9F5DBD", 62674))
			_lookup.Add(TextDecoder.Decode("5B573054-F44C-4187-9C83-5069DD7D30FC", 60180), TextDecoder.Decode("941CA7B0-94A0-41EE-9641-E73ED40DB2FC", 61516))
			_lookup.Add(TextDecoder.Decode("569DE1CA-05ED-462D-93EE-9C8268434EFF", 59150), TextDecoder.Decode("62D2AD82-009E-4924-A1AB-E13A32C5FFBB", 62184))
			_lookup.Add(TextDecoder.Decode("3826AE87-49DB-4E91-9250-4A7339A835B7", 60006), TextDecoder.Decode("DCC43493-3304-4B4F-8D51-163A4F5B5708", 57807))
			_lookup.Add(TextDecoder.Decode("2AC164D8-EA91-4B38-A35D-625D6B49247B", 61663), TextDecoder.Decode("40030624-3612-4A5A-A7D4-28B5B20EFE4C", 57777))
			_lookup.Add(TextDecoder.Decode("C57053ED-EA82-4E56-BF05-27B4192EE906", 57976), TextDecoder.Decode("EBBF0348-3C86-400E-9418-ACDA038FF962", 62438))
			_lookup.Add(TextDecoder.Decode("0D9776FD-E9BC-4B78-A50B-8BBD4D39EA70", 58308), TextDecoder.Decode("18197DA1-8D6A-4548-B3BF-Ad536541AE9B", 62361))
			_lookup.Add(TextDecoder.Decode("291081B3-BF4D-45C3-A222-57D2E6A32E37", 61826), TextDecoder.Decode("E459C54C-0D71-4899-B057-BBCE79EF9096", 59894))
			_lookup.Add(TextDecoder.Decode("EC1C75C6-B32C-40CC-B8ED-C27B583CA2D8", 61143), TextDecoder.Decode("D438C93B-586E-45C7-B7B0-00644E25046E", 61966))
			_lookup.Add(TextDecoder.Decode("F0F8C866-12AE-4A96-B405-447FC292C42D", 57930), TextDecoder.Decode("4E408906-FD5F-4EFE-A19C-555AC773CC8D", 58426))
			_lookup.Add(TextDecoder.Decode("5850044D-1C1A-4CCE-9AF3-3DD030EAF98B", 61760), TextDecoder.Decode("5353D2CE-3DAB-4F2E-870D-E0943253A34B", 59408))
		End Sub

		''' <summary>
		''' Converts a metric section name to its imperial equivalent
		''' </summary>
		''' <param name="metricName">The metric section name to convert</param>
		''' <returns>The corresponding imperial section name, or Nothing if no mapping exists</returns>
		Public Shared Function ConvertToImperial(metricName As String) As String
			' A Nothing argument makes Trim throw, and the Catch below turns that into a Nothing
			' result, the same as an unknown name. For example, "  abc " becomes "ABC" before the
			' lookup. Replace removes every occurrence of the decoded text, wherever it sits, not
			' only a leading one. The dictionary uses the default case-sensitive comparer, so only
			' keys already stored in upper case without outer spaces can ever match.
			Try
				' Clean the input name - remove extra spaces and normalize
				Dim cleanName As String = metricName.Trim().ToUpper()

				' Remove the prefix if it exists
				cleanName = cleanName.Replace(TextDecoder.Decode("CAD8524B-8E68-4E4A-BB65-C77C19BD1C9F", 61880), "")

				' Look for an exact match
				If _lookup.ContainsKey(cleanName) Then
					' ContainsKey followed by the indexer searches the dictionary twice, but it
					' never throws KeyNotFoundException here.
					Return _lookup(cleanName)
				End If

				' If no exact match is found, return Nothing
				Return Nothing
			Catch ex As Exception
				' Any exception, including one from the decoding call on the Replace line, ends as
				' Nothing, so callers cannot tell a failure from a missing mapping.
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Gets all available metric section names
		''' </summary>
		''' <returns>List of available metric section names</returns>
		Public Shared Function GetAvailableMetricNames() As List(Of String)
			' ToList builds a new list each call, so changing it does not touch _lookup. Its order
			' follows the dictionary's enumeration order, not any sorting.
			Return _lookup.Keys.ToList()
		End Function

		''' <summary>
		''' Gets all available imperial section names
		''' </summary>
		''' <returns>List of available imperial section names</returns>
		Public Shared Function GetAvailableImperialNames() As List(Of String)
			' For an unchanged dictionary, Keys and Values enumerate in matching order, so index i
			' here pairs with index i of GetAvailableMetricNames. Values are not required to be
			' unique and may repeat.
			Return _lookup.Values.ToList()
		End Function

	End Class

End Module
