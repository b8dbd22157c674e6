' Writes the record viewer's loaded data to CSV files: trend samples, the event log, comments and
' signature entries, plus a helper that returns the first or last trend timestamp. Each export
' first picks the field separator from the locale's decimal separator. It then deletes any file at
' fpath and opens a StreamWriter whose code page depends on gCulture. It writes a header block
' built from comma-separated label lists returned by GetXmlMsg, then the data rows, and closes the
' writer in Finally. On an exception a message box is shown and -1 is returned; the trend export
' also drives dlgRead.PBar while it writes rows.
Imports System.Text
Imports System.IO
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDef

Partial Public Class FormRecord
	Inherits System.Windows.Forms.Form

	'File Binary

	'********************************************************************************
	'トレンドCSV出力処理
	'RETRUN:	0=Success, Other=error code
	'********************************************************************************
	Public Function OutputTrendCSV(ByVal fpath As String, _
							  ByVal hed As Integer, _
							  ByVal rng As Integer, _
							  ByVal sttim As Date, _
							  ByVal edtim As Date) As Integer

		' Stays 0 unless the main Try below catches an exception.
		Dim ret As Integer = 0
		Dim CSVdata As StringBuilder = New StringBuilder
		Dim st As String
		Dim wDate As Date			'書込対象日時
		' Counts only data rows that pass the date filter; it is both the progress bar value and
		' the basis for how often the bar is refreshed.
		Dim cntWriteData As Integer = 0

		' The user's LCID decides the separator: where decimals are written with a comma (e.g.
		' "1,5"), fields are split by ";" so formatted channel values are not broken into two
		' fields.
		Dim lcid = PublicModule.GetUserLCID()
		Dim ci As New Globalization.CultureInfo(lcid)
		Dim brk As String
		If (ci.NumberFormat.NumberDecimalSeparator = ",") Then
			brk = ";"
		Else
			brk = ","
		End If

		Try
			' Deleting first means a locked or read-only file fails here and returns -1 before any
			' writer is opened.
			If (File.Exists(fpath)) Then
				Kill(fpath)
			End If
		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			Return -1
		End Try

		Dim cs As StreamWriter
		' ko-KR writes in code page 949 and zh-CN in 65001 (UTF-8); every other culture uses 932.
		' The writer is created outside the Try below, so an exception while opening it goes to
		' the caller rather than the message box.
		If (gCulture = "ko-KR") Then
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(949))
		ElseIf (gCulture = "zh-CN") Then	'中国語
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(65001))
		Else
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(932))
		End If

		Try

			' Only hed = 1 adds the descriptive header (serial, version, cycle, channel table and
			' group table); any other value goes straight to the column rows.
			If (hed = 1) Then
				With fLink
					'ヘッダ挿入
					Dim nst As String = GetXmlMsg(gCulture, "csv", 8)

					Dim col() As String
					' The label list for id 8 must hold at least three comma-separated entries
					' here because col(0) to col(2) are read; the other exports read only two.
					col = Split(nst, ",")

					CSVdata.Append(col(0))
					CSVdata.Append(brk)
					CSVdata.Append("""" & .serialno & """")
					CSVdata.AppendLine()
					CSVdata.Append(col(1))
					CSVdata.Append(brk)
					CSVdata.Append("""" & .softversion & """")
					CSVdata.AppendLine()
					CSVdata.Append(col(2))
					CSVdata.Append(brk)
					CSVdata.Append(GetCycStr())
					CSVdata.AppendLine()

					Dim fmt As String = GetXmlMsg(gCulture, "csv", 2)
					col = Nothing
					col = Split(fmt, ",")
					For i = 0 To col.Length - 1
						CSVdata.Append(col(i))
						CSVdata.Append(brk)
					Next
					' Touches only the last character, so the trailing separator left by the loop
					' is removed; for example "CH,TYPE," becomes "CH,TYPE". brk is always one
					' character, so a count of 1 covers it.
					CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
					CSVdata.AppendLine()

					' One line per channel whose typ is not 0, numbered from 1 with two digits
					' (index 4 gives "05"). Text fields are quoted with embedded quotes doubled,
					' so a"b is written as "a""b".
					For i = 0 To .ch.Length - 1
						With .ch(i)
							If (.typ = 0) Then Continue For
							CSVdata.Append(Format(i + 1, "00")) 'CH
							CSVdata.Append(brk)
							CSVdata.Append(GetRecTypStr(.typ)) 'TYPE
							CSVdata.Append(brk)
							' cidx must be a valid index into ColorTbl, or the exception aborts
							' the export through the Catch below.
							CSVdata.Append(ColorTbl(.cidx).cname) 'COLOR
							CSVdata.Append(brk)
							CSVdata.Append(.dpt) 'DP
							CSVdata.Append(brk)
							CSVdata.Append(.recrngL) 'LO
							CSVdata.Append(brk)
							CSVdata.Append(.recrngH) 'HI
							CSVdata.Append(brk)
							st = """" & Replace(.unit, """", """""") & """"
							CSVdata.Append(st) 'UNIT
							CSVdata.Append(brk)
							st = """" & Replace(.tagno, """", """""") & """" 'TAG NO
							CSVdata.Append(st)
							CSVdata.Append(brk)
							st = """" & Replace(.longtag, """", """""") & """" 'Channel Display name
							CSVdata.Append(st)
							CSVdata.AppendLine()
						End With
					Next
					CSVdata.AppendLine()

					fmt = GetXmlMsg(gCulture, "csv", 9)
					col = Nothing
					col = Split(fmt, ",")
					For i = 0 To col.Length - 1
						CSVdata.Append(col(i))
						CSVdata.Append(brk)
					Next
					CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
					CSVdata.AppendLine()

					' One line per visible group button. The first field is "Sub" when rectyp is
					' 2, otherwise the two-digit group number. It is followed by the 12 channel
					' numbers in tagdat(i, 0..11) and the quoted button text. No trailing strip is
					' needed because the text is the last field.
					For i = 0 To RadioGrp.Length - 1
						If (RadioGrp(i).Visible = True) Then
							If (fLink.rectyp = 2) Then
								CSVdata.Append("Sub")
								CSVdata.Append(brk)
							Else
								CSVdata.Append(Format(i + 1, "00"))
								CSVdata.Append(brk)
							End If
							For k As Integer = 0 To 11
								CSVdata.Append(Format(tagdat(i, k).ch, "00"))
								CSVdata.Append(brk)
							Next
							st = """" & Replace(RadioGrp(i).Text, """", """""") & """"
							CSVdata.Append(st)
							CSVdata.AppendLine()
						End If
					Next
					CSVdata.AppendLine()

					' The whole header block goes out in one write; the buffer is cleared right
					' after for the column rows.
					cs.Write(CSVdata.ToString)

				End With
			End If

			' Reached whether or not the header was written, so the column rows always start from
			' an empty buffer.
			CSVdata.Length = 0

			Dim vfmt As String = GetXmlMsg(gCulture, "csv", 3)
			Dim col2() As String = Nothing
			col2 = Split(vfmt, ",")
			For i = 0 To col2.Length - 1
				CSVdata.Append(col2(i))
				CSVdata.Append(brk)
			Next
			' The localized date and time labels are followed by a "[ms]" column and one column
			' per active channel. A typ 1 channel gets two identically named columns because each
			' data row writes two values for it; for example channel 3 with typ 1 yields
			' GeneralTbl(0) & "3" twice.
			CSVdata.Append("[ms]")
			CSVdata.Append(brk)
			' These three header rows walk a fixed 48 channels, so fLink.ch needs at least 48
			' entries. The data rows walk ch.Length, and columns line up only when both counts
			' agree.
			For i = 0 To 47
				With fLink.ch(i)
					If (.typ = 0) Then Continue For
					st = GeneralTbl(0) & (i + 1).ToString
					CSVdata.Append(st)
					CSVdata.Append(brk)
					If (.typ = 1) Then
						CSVdata.Append(st)
						CSVdata.Append(brk)
					End If
				End With
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			' Three leading separators leave the date, time and ms columns empty, so each unit
			' sits under its channel column.
			CSVdata.Append(brk & brk & brk)
			For i = 0 To 47
				With fLink.ch(i)
					If (.typ = 0) Then Continue For
					st = """" & Replace(.unit, """", """""") & """"  'UNIT
					CSVdata.Append(st)
					CSVdata.Append(brk)
					If (.typ = 1) Then
						CSVdata.Append(st)
						CSVdata.Append(brk)
					End If
				End With
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			' GetRecTbl labels follow the same shape as the channel columns: typ 1 writes indices
			' 0 and 1 (two columns), typ 2 writes 2, and typ 3 writes 3. Other typ values,
			' including 0, add nothing.
			CSVdata.Append(brk & brk & brk)
			For i = 0 To 47
				With fLink.ch(i)
					Select Case .typ
						Case 1
							CSVdata.Append(GetRecTbl(0))
							CSVdata.Append(brk)
							CSVdata.Append(GetRecTbl(1))
							CSVdata.Append(brk)
							Exit Select
						Case 2
							CSVdata.Append(GetRecTbl(2))
							CSVdata.Append(brk)
							Exit Select
						Case 3
							CSVdata.Append(GetRecTbl(3))
							CSVdata.Append(brk)
							Exit Select
					End Select
				End With
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			cs.Write(CSVdata.ToString)

			' Rows per progress refresh. For example, a Maximum of 5000 with GRH_MRG of 50
			' refreshes every 100 rows. Math.Max keeps the step at least 1 so the Mod below cannot
			' divide by zero.
			Dim sepp As Integer = dlgRead.PBar.Maximum \ GRH_MRG
			sepp = Math.Max(sepp, 1)

			For i As Integer = 0 To fDispRec.Length - 1

				wDate = fDispRec(i).rectime

				' rng 0 writes every record (as the event and comment exports do); otherwise both
				' ends of the range are inclusive.
				If (rng = 0 Or ( _
				   DateDiff(DateInterval.Second, sttim, wDate) >= 0 And _
				   DateDiff(DateInterval.Second, wDate, edtim) >= 0)) Then

					'データ
					CSVdata.Length = 0

					With fDispRec(i)
						'日付
						CSVdata.Append(DateFmtConv(.rectime, DateFmt, 1))
						CSVdata.Append(brk)
						'時間（ms）
						CSVdata.Append(Format(.rectime, FMT_TIME))
						CSVdata.Append(brk)
						'１Cycleの時
						If (fLink.reccyc = 1) Then
							'10mS
							CSVdata.Append(Format(.msec, ""))
							' With reccyc 1, msec is followed by two zeros, so msec 5 becomes
							' "500"; every other cycle writes "000".
							CSVdata.Append("00")
						Else
							'000mS
							CSVdata.Append("000")
						End If
						CSVdata.Append(brk)

						' Values are converted with the channel's decimal places dpt. A typ 1
						' channel also writes column 1 of dat for the same ridx, which matches its
						' doubled header columns.
						For j = 0 To fLink.ch.Length - 1
							With fLink.ch(j)
								'表示無しは取り込まない
								If (.typ = 0) Then
									Continue For
								End If
								CSVdata.Append(ChDatCnvCSV(fDispRec(i).dat(.ridx, 0), .dpt, j))
								CSVdata.Append(brk)
								If (.typ = 1) Then
									CSVdata.Append(ChDatCnvCSV(fDispRec(i).dat(.ridx, 1), .dpt, j))
									CSVdata.Append(brk)
								End If
							End With
						Next
					End With
					CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
					'CSVファイルへ書き込み
					CSVdata.AppendLine()
					' Rows are written one at a time, so the buffer never holds more than a single
					' row.
					cs.Write(CSVdata.ToString)
					cntWriteData = cntWriteData + 1

					' PBar.Maximum must be at least the number of rows written, because a
					' ProgressBar rejects a Value above Maximum and the exception would end the
					' export through the Catch below.
					If (cntWriteData Mod sepp) = 0 Then
						dlgRead.PBar.Value = cntWriteData
						dlgRead.Refresh()
					End If
				End If
			Next

		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			ret = -1
		Finally
			' Runs on both paths; on failure the lines written so far stay in the file.
			cs.Close()
		End Try

		Return ret

	End Function

	'********************************************************************************
	'イベント記録CSV出力処理
	'RETRUN:	0=Success, Other=error code
	'********************************************************************************
	Public Function OutputEventCSV(ByVal fpath As String, _
							  ByVal sttim As Date, _
							  ByVal edtim As Date, _
							  ByVal rng As Integer) As Integer

		' Returned as the result: it stays 0 on success and becomes -1 in the Catch.
		Dim cntWriteData As Integer = 0		'書込データのカウント
		Dim wDate As Date					'書込対象日時
		Dim EvtNo As Integer				'イベント№または警報レベル
		Dim CSVdata As StringBuilder = New StringBuilder
		Dim brk As String

		' An empty event grid returns 0 before the file is deleted, so an existing file at fpath
		' is left as it was.
		If (DgvAll.RowCount = 0) Then
			Return cntWriteData
		End If

		Dim lcid = PublicModule.GetUserLCID()
		Dim ci As New Globalization.CultureInfo(lcid)
		If (ci.NumberFormat.NumberDecimalSeparator = ",") Then
			brk = ";"
		Else
			brk = ","
		End If

		Try
			If (File.Exists(fpath)) Then
				Kill(fpath)
			End If
		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			Return -1
		End Try

		Dim cs As StreamWriter
		If (gCulture = "ko-KR") Then
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(949))
		ElseIf (gCulture = "zh-CN") Then	'中国語
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(65001))
		Else
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(932))
		End If

		CSVdata.Length = 0
		Try

			Dim fmt As String
			'ヘッダー Ver2.00
			fmt = GetXmlMsg(gCulture, "csv", 8)
			Dim col() As String = Nothing
			col = Split(fmt, ",")

			CSVdata.Append(col(0))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.serialno & """")
			CSVdata.AppendLine()
			CSVdata.Append(col(1))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.softversion & """")
			CSVdata.AppendLine()
			CSVdata.AppendLine()

			fmt = GetXmlMsg(gCulture, "csv", 4)
			'ファイルフォーマットに従って出力
			col = Nothing
			col = Split(fmt, ",")
			For i = 0 To col.Length - 1
				CSVdata.Append(col(i))
				CSVdata.Append(brk)
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			fmt = GetXmlMsg(gCulture, "csv", 10)
			'ファイルフォーマットに従って出力
			col = Nothing
			col = Split(fmt, ",")
			For i = 0 To col.Length - 1
				CSVdata.Append(col(i))
				CSVdata.Append(brk)
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			cs.Write(CSVdata.ToString)

			' Unlike the trend export, all event rows are collected in the buffer and written once
			' at the end.
			CSVdata.Length = 0
			'データ部

			For t As Integer = 0 To fEvtRec.Length - 1

				With fEvtRec(t)
					' The stored rectime goes through ConvToDate before the inclusive,
					' second-granularity range check.
					wDate = ConvToDate(.rectime)

					'日付範囲チェック
					'書込範囲内なら出力処理
					If (rng = 0 Or ( _
					   DateDiff(DateInterval.Second, sttim, wDate) >= 0 And _
					   DateDiff(DateInterval.Second, wDate, edtim) >= 0)) Then

						CSVdata.Append(DateFmtConv(wDate, DateFmt, 1))
						CSVdata.Append(brk)
						CSVdata.Append(Format(wDate, FMT_TIME))
						CSVdata.Append(brk)

						EvtNo = .evtno

						'仕様変更#No.1
						'タイプ判定（システム仕様変更）
						If (.evttyp = 0) Then
							'Type
							CSVdata.Append(GetEvtCSV(0))
							CSVdata.Append(brk)
							'Event No.
							CSVdata.Append(Format(EvtNo, "00"))
							CSVdata.Append(brk)
							'LC
							CSVdata.Append(Format(CInt(.almlv), "00"))
							CSVdata.Append(brk)
							'Status
							CSVdata.Append("""" & GetAlmCSV(.evtsts) & """")
						ElseIf (.evttyp = 2) Then
							'Type
							CSVdata.Append(GetEvtCSV(2))
							CSVdata.Append(brk)
							' This localized text is quoted but its embedded quotes are not
							' doubled, unlike the type 1 message.
							CSVdata.Append("""" & GetXmlMsg(gCulture, "csvmsg", EvtNo) & """")
						ElseIf (.evttyp = 1) Then
							'Type
							CSVdata.Append(GetEvtCSV(1))
							CSVdata.Append(brk)
							CSVdata.Append("""" & Replace(GetMsgStr(EvtNo), """", """""") & """")
						End If

						CSVdata.AppendLine()

					End If
				End With
			Next

			' This single write emits every collected row; if nothing falls inside the range, the
			' file holds only the header.
			cs.Write(CSVdata.ToString)

		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			cntWriteData = -1
		Finally
			cs.Close()
		End Try

		Return cntWriteData

	End Function

	'********************************************************************************
	'コメント記録CSV出力処理
	'RETRUN:	0=Success, Other=error code
	'********************************************************************************
	Public Function OutputCommentCSV(ByVal fpath As String, _
							   ByVal sttim As Date, _
							   ByVal edtim As Date, _
							   ByVal rng As Integer) As Integer

		' Returned as the result: it stays 0 on success and becomes -1 in the Catch.
		Dim cntWriteData As Integer = 0		'書込データのカウント
		Dim wDate As Date					'書込対象日時
		Dim CSVdata As StringBuilder = New StringBuilder
		Dim brk As String

		' An empty comment grid returns 0 without deleting or creating the file.
		If (DgvCmt.RowCount = 0) Then
			Return cntWriteData
		End If

		' Unlike the trend and event exports, this one reads CurrentUICulture instead of the user
		' LCID. sep is also kept as the decimal mark between time and milliseconds.
		Dim sep As String = Globalization.CultureInfo.CurrentUICulture.NumberFormat.NumberDecimalSeparator
		If (sep = ",") Then
			brk = ";"
		Else
			brk = ","
		End If

		Try
			If (File.Exists(fpath)) Then
				Kill(fpath)
			End If
		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			Return -1
		End Try

		Dim cs As StreamWriter
		If (gCulture = "ko-KR") Then
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(949))
		ElseIf (gCulture = "zh-CN") Then	'中国語
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(65001))
		Else
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(932))
		End If

		CSVdata.Length = 0
		Try

			Dim fmt As String
			'ヘッダー Ver2.00
			fmt = GetXmlMsg(gCulture, "csv", 8)
			Dim col() As String = Nothing
			col = Split(fmt, ",")
			CSVdata.Append(col(0))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.serialno & """")
			CSVdata.AppendLine()
			CSVdata.Append(col(1))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.softversion & """")
			CSVdata.AppendLine()
			CSVdata.AppendLine()

			'ファイルフォーマットに従って出力
			fmt = GetXmlMsg(gCulture, "csv", 5)
			col = Nothing
			col = Split(fmt, ",")
			For i = 0 To col.Length - 1
				CSVdata.Append(col(i))
				CSVdata.Append(brk)
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			cs.Write(CSVdata.ToString)
			CSVdata.Length = 0

			For i = 0 To fDispCmt.Length - 1
				With fDispCmt(i)
					' Only entries with flg equal to 1 are exported; all others are skipped before
					' the date check.
					If (.flg <> 1) Then
						Continue For
					End If
					wDate = .rectime
					'日付範囲チェック
					'書込範囲内なら出力処理
					If (rng = 0 Or ( _
					   DateDiff(DateInterval.Second, sttim, wDate) >= 0 And _
					   DateDiff(DateInterval.Second, wDate, edtim) >= 0)) Then

						CSVdata.Append(DateFmtConv(wDate, DateFmt, 1))
						CSVdata.Append(brk)
						' The time text, the separator and the unpadded msec are joined, so msec 7
						' and 70 give ".7" and ".70" when sep is ".".
						CSVdata.Append(Format(wDate, FMT_TIME) & sep & Format(.msec, ""))
						CSVdata.Append(brk)

						' The channel id is written with two digits; the quoted comment text
						' follows with its quotes doubled.
						CSVdata.Append(Format(.chid, "00"))
						CSVdata.Append(brk)
						CSVdata.Append("""" & Replace(.dat, """", """""") & """")
						CSVdata.AppendLine()

					End If
				End With
			Next
			' All matching comments go out in this one write.
			cs.Write(CSVdata.ToString)
		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			cntWriteData = -1
		Finally
			cs.Close()
		End Try

		Return cntWriteData

	End Function

	'********************************************************************************
	'シグニチャー記録CSV出力処理
	'RETRUN:	0=Success, Other=error code
	'********************************************************************************
	Public Function OutputSingCSV(ByVal fpath As String) As Integer

		' Returned as the result: it stays 0 on success and becomes -1 in the Catch.
		Dim cntWriteData As Integer = 0		'書込データのカウント
		Dim CSVdata As StringBuilder = New StringBuilder
		Dim brk As String
		Dim jst As String
		Dim sep As String = Globalization.CultureInfo.CurrentUICulture.NumberFormat.NumberDecimalSeparator

		If (sep = ",") Then
			brk = ";"
		Else
			brk = ","
		End If

		Try
			If (File.Exists(fpath)) Then
				Kill(fpath)
			End If
		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			Return -1
		End Try

		Dim cs As StreamWriter
		If (gCulture = "ko-KR") Then
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(949))
		ElseIf (gCulture = "zh-CN") Then	'中国語
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(65001))
		Else
			cs = New StreamWriter(fpath, False, System.Text.Encoding.GetEncoding(932))
		End If

		CSVdata.Length = 0
		Try

			Dim fmt As String
			'ヘッダー Ver2.00
			fmt = GetXmlMsg(gCulture, "csv", 8)
			Dim col() As String = Nothing
			col = Split(fmt, ",")
			CSVdata.Append(col(0))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.serialno & """")
			CSVdata.AppendLine()
			CSVdata.Append(col(1))
			CSVdata.Append(brk)
			CSVdata.Append("""" & fLink.softversion & """")
			CSVdata.AppendLine()
			CSVdata.AppendLine()

			'ファイルフォーマットに従って出力
			fmt = GetXmlMsg(gCulture, "csv", 14)
			col = Nothing
			col = Split(fmt, ",")
			For i = 0 To col.Length - 1
				CSVdata.Append(col(i))
				CSVdata.Append(brk)
			Next
			CSVdata.Replace(brk, "", CSVdata.Length - 1, 1)
			CSVdata.AppendLine()

			cs.Write(CSVdata.ToString)

			fmt = GetXmlMsg(gCulture, "csv", 15)
			CSVdata.Length = 0
			' rectyp 1 takes its signatures from fSecMMng and any other value from fSecSMng; both
			' branches build identical rows.
			If (fLink.rectyp = 1) Then
				For i = 0 To fSecMMng.sig.Length - 1
					' The label is the id 15 prefix plus a 1-based number, so the third entry gets
					' the prefix followed by "3".
					CSVdata.Append(fmt & (i + 1).ToString("0"))
					CSVdata.Append(brk)
					'サイン有り・無し
					With fSecMMng.sig(i)
						' sinsts must be a valid index into SignStsTable.
						CSVdata.Append(SignStsTable(.sinsts))
						CSVdata.Append(brk)
						'サイン有り
						If (.sinsts <> 0) Then
							CSVdata.Append("""" & Replace(SetByteToStr(.user), """", """""") & """")
							CSVdata.Append(brk)
							CSVdata.Append("""" & Replace(SetByteToStr(.optchar), """", """""") & """")
							CSVdata.Append(brk)
							Dim datr As Date
							' The time comes back from FromUnixTime as text and is re-parsed under
							' the current culture. If parsing fails, an empty field keeps the
							' later columns in place.
							jst = FromUnixTime(.sintime)
							If (Date.TryParse(jst, datr)) Then
								CSVdata.Append(DateFmtConv(datr, DateFmt, 0))
								CSVdata.Append(brk)
							Else
								CSVdata.Append(brk)
							End If
							CSVdata.Append("""" & Replace(SetByteToStr(.msg), """", """""") & """")
							CSVdata.Append(brk)
						End If
					End With
					CSVdata.AppendLine()
				Next
			Else
				' Same row layout as the branch above, read from fSecSMng.
				For i = 0 To fSecSMng.sig.Length - 1
					CSVdata.Append(fmt & (i + 1).ToString("0"))
					CSVdata.Append(brk)
					'サイン有り・無し
					With fSecSMng.sig(i)
						CSVdata.Append(SignStsTable(.sinsts))
						CSVdata.Append(brk)
						'サイン有り
						If (.sinsts <> 0) Then
							CSVdata.Append("""" & Replace(SetByteToStr(.user), """", """""") & """")
							CSVdata.Append(brk)
							CSVdata.Append("""" & Replace(SetByteToStr(.optchar), """", """""") & """")
							CSVdata.Append(brk)
							Dim datr As Date
							jst = FromUnixTime(.sintime)
							If (Date.TryParse(jst, datr)) Then
								CSVdata.Append(DateFmtConv(datr, DateFmt, 0))
								CSVdata.Append(brk)
							Else
								CSVdata.Append(brk)
							End If
							CSVdata.Append("""" & Replace(SetByteToStr(.msg), """", """""") & """")
							CSVdata.Append(brk)
						End If
					End With
					CSVdata.AppendLine()
				Next
			End If
			' These rows keep their trailing separator because no final strip is applied.
			cs.Write(CSVdata.ToString)

		Catch exc As Exception
			MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
			cntWriteData = -1
		Finally
			cs.Close()
		End Try

		Return cntWriteData

	End Function

	'********************************************************************************
	'データ有り時間の取得処理
	'********************************************************************************
	Public Function GetStEdTime(ByVal n As Integer) As Date

		' n = 0 returns the first element and any other n the last. They are the oldest and newest
		' times only while fDispRec is in time order, and an empty array makes the index throw.
		If (n = 0) Then
			'最古時刻
			Return fDispRec(0).rectime
		Else
			'最新時刻
			Return fDispRec(fDispRec.Length - 1).rectime
		End If

	End Function

End Class
