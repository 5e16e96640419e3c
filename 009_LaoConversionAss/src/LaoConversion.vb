' Converts text typed in legacy Lao font encodings into Unicode, using mapping tables read from
' the .map files in a mapping folder under the working directory. The constructor loads every file
' in sorted name order, so font group N means the Nth file. Each file becomes either a hashtable
' or a fixed 2001-by-2 integer array, chosen by one letter in its name. Convert2Unicode then maps
' the input one character at a time through whichever table that group holds.
Imports System.IO

Public Class LaoConversion

	Dim fontmaps As New ArrayList()



	Public Sub New()
		'load font mapping table
		Dim mf As String
		Dim mapfiles() As String

		mapfiles = Directory.GetFiles(".\mapping", "*.map")
		' Sorting fixes the list order, so a fontgroup number always picks the same file whatever
		' order the directory listing returns.
		Array.Sort(mapfiles)
		For Each mf In mapfiles
			Call LoadFontMap(mf)
		Next

	End Sub


	Private Sub LoadFontMap(ByVal mapfile As String)
		Dim lao_char As Integer = 0
		Dim colon_pos, plus_pos As Integer
		colon_pos = 0
		plus_pos = 0

		Dim shift_cp As Integer = 0

		Dim lines() As String
		Dim line, cp As String
		Dim ftype As Char

		' Reads the letter just before ".map"; for "abcs.map" (length 8) index 3 gives 's'.
		ftype = mapfile.Chars(mapfile.Length - 5)

		If ftype = "s" Then
			Dim mapping_hash As New Hashtable()
			Dim mapping_data() As Integer
			lines = File.ReadAllLines(mapfile)
			For Each line In lines
				' A fresh two-slot array per line gives each hashtable entry its own data; slot 1
				' stays 0 when the line has no "+" part.
				ReDim mapping_data(1)
				' Lines read "hex:hex" or "hex:hex+hex"; a line without a colon throws, and a
				' repeated key makes Add throw.
				colon_pos = line.IndexOf(":")
				cp = line.Substring(0, colon_pos)
				lao_char = Convert.ToInt32(cp, 16)
				line = line.Substring(colon_pos + 1)
				If line <> "" Then
					plus_pos = line.IndexOf("+")
					If plus_pos <> -1 Then
						cp = line.Substring(0, plus_pos)
						mapping_data(0) = Convert.ToInt32(cp, 16)
						line = line.Substring(plus_pos + 1)
						mapping_data(1) = Convert.ToInt32(line, 16)
					Else
						mapping_data(0) = Convert.ToInt32(line, 16)
					End If
					mapping_hash.Add(lao_char, mapping_data)
				End If
			Next

			' Insert font map into font map array list
			fontmaps.Add(mapping_hash)
		Else
			'Shift unicode mapping table codepoint

			Dim mappingdata(2000, 1) As Integer
			shift_cp = 7000
			lines = File.ReadAllLines(mapfile)
			For Each line In lines
				colon_pos = line.IndexOf(":")
				cp = line.Substring(0, colon_pos)
				lao_char = Convert.ToInt32(cp, 16)
				' Codes of 8000 or more move down 7000 to fit the 2001 rows (8016 becomes 1016);
				' any other code above 2000 overflows the array.
				If lao_char >= 8000 Then
					lao_char -= shift_cp
				End If
				line = line.Substring(colon_pos + 1)
				If line <> "" Then
					plus_pos = line.IndexOf("+")
					If plus_pos <> -1 Then
						cp = line.Substring(0, plus_pos)
						mappingdata(lao_char, 0) = Convert.ToInt32(cp, 16)
						line = line.Substring(plus_pos + 1)
						mappingdata(lao_char, 1) = Convert.ToInt32(line, 16)
					Else
						mappingdata(lao_char, 0) = Convert.ToInt32(line, 16)
					End If
				End If
			Next

			fontmaps.Add(mappingdata)
		End If
	End Sub

	Public Function Convert2Unicode(ByVal input As String, ByVal fontgroup As Integer) As String
		Dim uc_string As String
		Dim lao_char As Integer

		Dim mapdata() As Integer
		Dim map_hash As Hashtable

		uc_string = ""
		lao_char = 0

		Dim i As Integer = 0
		Dim shift_cp As Integer = 0

		' fontgroup is 1-based, so 0 or a value past the loaded count throws.
		Dim obj As Object = fontmaps.Item(fontgroup - 1)

		If TypeOf (obj) Is Hashtable Then
			' System fonts
			map_hash = CType(obj, Hashtable)

			i = 0
			While i < input.Length
				lao_char = AscW(input.Chars(i))

				If map_hash.ContainsKey(lao_char) Then
					mapdata = CType(map_hash.Item(lao_char), Integer())
					' A zero slot means "no character", so an entry with both slots zero drops the
					' input character.
					If mapdata(0) <> 0 Then
						uc_string &= ChrW(mapdata(0))
					End If

					If mapdata(1) <> 0 Then
						uc_string &= ChrW(mapdata(1))
					End If
				Else
					uc_string &= input.Chars(i)
				End If
				i += 1
			End While
		Else
			' TLC fonts
			Dim map_array As Integer(,)

			shift_cp = 7000
			map_array = CType(obj, Integer(,))

			i = 0
			While i < input.Length
				lao_char = AscW(input.Chars(i))
				' Same shift as the loader, so lookups hit the rows it filled.
				If lao_char >= 8000 Then
					lao_char -= shift_cp
				End If
				' A code outside the table or a zero first slot means no mapping, so the character
				' passes through unchanged.
				If lao_char <= map_array.GetUpperBound(0) AndAlso map_array(lao_char, 0) <> 0 Then
					uc_string &= ChrW(map_array(lao_char, 0))
					If map_array(lao_char, 1) <> 0 Then
						uc_string &= ChrW(map_array(lao_char, 1))
					End If
				Else
					uc_string &= input.Chars(i)
				End If

				i += 1
			End While

		End If

		Return uc_string

	End Function

End Class
