' Builds fixed-width text files in OldPath, from the meeting data held in KS and from a
' comma-separated odds file under AppPath. KAISAI_INFO_MAKE writes one line per meeting into two
' files: a short summary, and a timetable with a padded slot for each race. ODDS_INFO_MAKE turns
' each usable odds row into a single padded line. Both routines replace their output files rather
' than append, and they end by forcing a garbage collection.
Option Compare Text
Option Explicit On

Imports System.IO.Directory
Imports System.IO
Imports System.Text

Module JraIPAT


	Sub KAISAI_INFO_MAKE()

		Dim aff As Integer, nn As Integer
		' Meetings are read from KS(1) to KS(KsSum), so when KsSum is zero no file is opened and
		' any existing output files are left as they are.
		If KsSum <> 0 Then
			Dim stm1 As New StreamWriter(OldPath & "Jrainfo.txt", False, System.Text.Encoding.Default)
            Dim stm2 As New StreamWriter(OldPath & "Jratime.txt", False, System.Text.Encoding.Default)
            Dim str0 As String, str1 As String
            For aff = 1 To KsSum
				str0 = StrMoji(KS(aff).Kaiji, 2) & "回" & StrMoji(KS(aff).Baba, 4) & StrMoji(KS(aff).Nichi, 2) & "日" & KS(aff).Date8 & "(" & vbLeft(KS(aff).Week, 1) & ")" & vbLeft(KS(aff).GetDate8, 8) & "天候:         芝:           ダート:       "
				str1 = "第" & StrMoji(KS(aff).Kaiji, 2) & "回  " & StrMoji(KS(aff).Baba, 4) & "競馬  " & "第" & StrMoji(KS(aff).Nichi, 2) & "日  " & "(" & vbLeft(KS(aff).Week, 1) & ")       天候:         芝:         ダート:       " & Space(23)
				' Each timetable line always holds twelve race slots. A race with a blank number
				' still takes 46 spaces so later slots stay in their columns.
				For nn = 1 To 12
					If Trim(KS(aff).Race(nn)) = "" Then
						str1 = str1 & Space(46)
					Else
						Dim str9 As String = "発売 "
						' The status applies to every race of the meeting at once: "締切" when
						' Maeuri is "終了", otherwise "発売".
						If KS(aff).Maeuri = "終了" Then str9 = "締切 "
						str1 = str1 & StrMoji(KS(aff).Race(nn), 2) & "R" & StrMoji(KS(aff).Start(nn), 5) & StrMoji(vbLeft(KS(aff).Tosu(nn), 2), 3) & str9 & StrFont(KS(aff).Henko(nn), 30)
					End If
				Next
				stm1.WriteLine(str0)
                stm2.WriteLine(str1)
            Next
			stm1.Close()
			stm2.Close()
		End If
		If System.IO.File.Exists(AppPath() & "Jraodds.txt") Then
			Dim date1 As Date = System.IO.File.GetLastWriteTime(AppPath() & "Jraodds.txt")
			If date1.Date >= Today.Date Then Exit Sub
		End If
		If System.IO.File.Exists(AppPath() & "JraDen2.txt") Then
		End If
		System.GC.Collect()
	End Sub
	Sub ODDS_INFO_MAKE()
		Dim ods() As String
		If System.IO.File.Exists(AppPath() & "Jraodz2.txt") Then
			Dim stm1 As New StreamReader(AppPath() & "Jraodz2.txt", System.Text.Encoding.Default)
			Dim stm2 As New StreamWriter(OldPath & "Jraodds.txt", False, System.Text.Encoding.Default)
			Dim strin As String
			Dim bang As Date
			Dim str1 As String
			While Not stm1.EndOfStream
				DoEvents()
				strin = stm1.ReadLine
				ods = strin.Split(",")
				str1 = ""
				' Rows with fewer than 19 comma-separated fields, or whose sixth field does not parse
				' as a date, write nothing, so blank, header or malformed lines are dropped.
				If UBound(ods) >= 18 AndAlso Date.TryParse(ods(5), bang) Then
					bang = Date.Parse(ods(5))
					' Fields 6 and 8 to 11 are not used. Fields 12 to 18 each get a 40-wide
					' column, followed by 40 trailing spaces.
					str1 = bang.ToString("yyyyMMdd") & StrMoji(ods(3), 4) & StrMoji(ods(2), 4) & StrMoji(ods(4), 4) & " " & StrMoji(ods(0), 2) & StrMoji(ods(1), 2) & " " & StrMoji(ods(7), 8) & StrFont(ods(12), 40) & StrFont(ods(13), 40) & StrFont(ods(14), 40) & StrFont(ods(15), 40) & StrFont(ods(16), 40) & StrFont(ods(17), 40) & StrFont(ods(18), 40) & Space(40)
					stm2.WriteLine(str1)
				End If
			End While
			stm1.Close()
			stm2.Close()
			stm1.Dispose()
			stm2.Dispose()
		End If
		System.GC.Collect()
	End Sub
End Module
