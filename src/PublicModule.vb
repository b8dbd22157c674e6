' Shared helpers used across the viewer: text and byte conversion in a code page chosen from
' gCulture, raw data words to scaled display text and back, date and Unix time formatting,
' keyboard shortcuts routed to the main form's menus, DPI-scaled DataGridView columns and
' merged-cell painting, the comma-delimited management and recorder list files, directory copy and
' move, and the dongle check. Most routines read the PublicDefine globals (gCulture, FMT_DP,
' FMT_DATE, FMT_TIME, ChErrTable, GeneralTbl, gSetup), so those must be loaded before the
' formatting and naming helpers run. Display values flow through ChDatCnvDigi into ChDatCnv or
' ChDatCnvExt. The reverse path runs from GetScaleVal through CnvExtToCnt or CnvExtToUCnt to
' LimitInt32.
Imports System.IO
Imports System.Text
Imports System.Runtime
Imports System.Runtime.InteropServices

''' <summary>
''' 主に共通で使用する関数郡など
''' </summary>
Module PublicModule
    ''' <summary>
    ''' Win32 GetUserDefaultLCID, used by the list file readers to build a CultureInfo for the
    ''' user's locale.
    ''' </summary>
    Public Declare Auto Function GetUserLCID Lib "kernel32.dll" Alias "GetUserDefaultLCID" () As Int32

    Public ReadOnly UnixEpoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
    ''' <summary>
    ''' Converted with CInt and passed as the seed argument of the dongle Open calls.
    ''' </summary>
    Private seed As String = "000000000"

    ''' <summary>
    ''' Counts encoded bytes rather than characters: code page 949 for ko-KR and 932 otherwise, so a
    ''' double-byte character counts as 2. SetStrToByte relies on this count to pad fixed-width
    ''' fields.
    ''' </summary>
    Function LenB(ByVal str As String) As Integer
        Dim ret As Integer
        If gCulture = "ko-KR" Then
            ret = System.Text.Encoding.GetEncoding(949).GetByteCount(str)
        Else
            ret = System.Text.Encoding.GetEncoding(932).GetByteCount(str)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Decodes a fixed-width field with the same code page choice as LenB. NUL padding is turned
    ''' into spaces first because VB Trim strips only spaces, so the padding then disappears with
    ''' the edge spaces.
    ''' </summary>
    Function SetByteToStr(ByRef barray As Byte()) As String
        Dim tmp As String
        If gCulture = "ko-KR" Then
            tmp = System.Text.Encoding.GetEncoding(949).GetString(barray)
        Else
            tmp = System.Text.Encoding.GetEncoding(932).GetString(barray)
        End If
        tmp = tmp.Replace(vbNullChar, " ")
        Return Trim(tmp)

    End Function

    ''' <summary>
    ''' Pads buf with spaces until its encoded length equals the array's current length, then
    ''' replaces barray with a new array. Example: a 10-byte field and 3 double-byte characters (6
    ''' bytes) get 4 spaces. Text already longer is not cut, so the new array is longer than the old
    ''' one.
    ''' </summary>
    Sub SetStrToByte(ByRef barray() As Byte, ByVal buf As String)

        Dim l As Integer = (barray.Length) - LenB(buf)
        If l > 0 Then
            buf += Space(l)

        End If
        If gCulture = "ko-KR" Then
            barray = System.Text.Encoding.GetEncoding(949).GetBytes(buf)
        Else
            barray = System.Text.Encoding.GetEncoding(932).GetBytes(buf)
        End If

    End Sub
    ''' <summary>
    ''' Returns 1 when bit pos of dat is set, else 0. Only positions 0 to 14 are tested, so the sign
    ''' bit 15 and any out-of-range position give 0. Example: dat 5 (binary 101), pos 2 gives 5 And
    ''' 4 = 4, so 1.
    ''' </summary>
    Function IntBitChk(ByVal dat As Short, ByVal pos As Short) As Integer
        If 0 <= pos And pos <= 14 Then
            If (dat And Math.Pow(2, pos)) <> 0 Then
                Return 1
            Else
                Return 0
            End If
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Collects the numbered members name1, name2 and so on, stopping at the first missing number,
    ''' so a gap hides later members (Lbl1, Lbl2, Lbl4 yields two). Returns Nothing when name1 is
    ''' absent, otherwise an array typed by the first element's runtime type.
    ''' </summary>
    Function GetControlArrayByName(ByVal frm As Form, ByVal name As String) As Object
        Dim ar As New ArrayList
        Dim ct As Object
        Dim i As Integer = 1
        Do
            ct = FindControlByFieldName(frm, name & i.ToString)
            i += 1
            If ct Is Nothing Then Exit Do
            ar.Add(CType(ct, Object))
        Loop
        If ar.Count = 0 Then
            Return Nothing
        Else
            Return ar.ToArray(ar(0).GetType)
        End If

    End Function

    ''' <summary>
    ''' Looks up a property first, then a field, by exact case-sensitive name. DeclaredOnly limits
    ''' the search to members declared on the form's own class, so inherited members are not found.
    ''' </summary>
    Function FindControlByFieldName(ByVal frm As Form, ByVal name As String) As Object
        Dim t As Type = frm.GetType()
        Dim propInfo As System.Reflection.PropertyInfo = _
        t.GetProperty(name, System.Reflection.BindingFlags.DeclaredOnly Or _
                            System.Reflection.BindingFlags.NonPublic Or _
                            System.Reflection.BindingFlags.Public Or _
                            System.Reflection.BindingFlags.Instance)
        If Not (propInfo Is Nothing) Then
            '該当したプロパティが見つかった
            Return propInfo.GetValue(frm, Nothing)
        End If
        Dim fldInfo As System.Reflection.FieldInfo = _
            t.GetField(name, System.Reflection.BindingFlags.DeclaredOnly Or _
                             System.Reflection.BindingFlags.NonPublic Or _
                             System.Reflection.BindingFlags.Public Or _
                             System.Reflection.BindingFlags.Instance)
        If Not (fldInfo Is Nothing) Then
            '該当したフィールドが見つかった
            Return fldInfo.GetValue(frm)
        End If
        '見つからなかった
        Return Nothing
    End Function


    ''' <summary>
    ''' True when orgend, a stop time that ConvToDate gave and that was turned to text, is no stop
    ''' time: Date(0), which prints as its time only ("0:00:00" in ja-JP, "12:00:00 AM" in en-US).
    ''' </summary>
    Function IsNoStopTime(ByVal orgend As String) As Boolean
        Dim oe As Date
        ' NoCurrentDateDefault puts a time-only string on day 1 of year 1 instead of today, which
        ' is what lets the printed Date(0) compare equal.
        Return Date.TryParse(orgend, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.NoCurrentDateDefault, oe) AndAlso oe = New Date(0)
    End Function

    ''' <summary>
    ''' Builds a date from six bytes: year offset from 2000, month, day, hour, minute, second. Any
    ''' invalid value, such as month 0 or hour 24, or an array shorter than six throws and yields
    ''' Date(0), the marker IsNoStopTime detects.
    ''' </summary>
    Function ConvToDate(ByRef barray As Byte()) As Date
        Dim today As Date
        Try
            today = New Date(CInt(barray(0) + 2000), CInt(barray(1)), CInt(barray(2)), CInt(barray(3)), CInt(barray(4)), CInt(barray(5)))
            Return today
        Catch ex As System.Exception
            Return New Date(0)
        End Try

    End Function

    ''' <summary>
    ''' input value add milli sec.
    ''' </summary>
    Function DateFmtAddMsec(ByVal dat As String, ByVal ms As Byte) As String
        ' ms is taken as tenths of a second: 5 gives ".500". Byte times Integer widens to Integer,
        ' so values above 9 produce four or more digits (12 gives ".1200").
        Return (dat & "." & Format(ms * 100, "000"))
    End Function
    ''' <summary>
    ''' input value and output format string
    ''' </summary>
    Function DateFmtConv(ByRef tm As Date, ByVal typ As Integer, Optional ByVal onlyDate As Integer = Nothing) As String
        ' typ indexes FMT_DATE, and onlyDate 1 leaves out FMT_TIME (the omitted argument is 0).
        ' Types 2 and 3 use en-US month and day names whatever the user's culture; other types go
        ' through Format with the current culture.
        Dim fmt As String
        If onlyDate = 1 Then
            fmt = FMT_DATE(typ) 'year/month/date
        Else
            fmt = FMT_DATE(typ) & " " & FMT_TIME 'year/month/date hh:mm:ss
        End If
        If typ = 2 Or typ = 3 Then
            'Microsoft Style
            Dim dokfi As Globalization.DateTimeFormatInfo _
                = New Globalization.CultureInfo("en-us").DateTimeFormat

            Return tm.ToString(fmt, dokfi)
        Else
            Return Format(tm, fmt)
        End If
    End Function
    ''' <summary>
    ''' 与えられた整数を小数点位置を指定して文字列に変換
    ''' </summary>
    Function ChDatCnv(ByVal dat As Short, ByVal dp As Integer) As String
        ' Shifts the decimal point left by dp, formats with FMT_DP(dp) and right-aligns to 8
        ' characters, so dp must be 0 to 6. Example: dat 1234, dp 2 gives 12.34 and "   12.34".
        ' The Single and Double overloads work the same way.
        Return (CDbl(dat) / (10 ^ dp)).ToString(FMT_DP(dp)).PadLeft(8)
    End Function
    Function ChDatCnv(ByVal dat As Single, ByVal dp As Integer) As String
        Return (CDbl(dat) / (10 ^ dp)).ToString(FMT_DP(dp)).PadLeft(8)
    End Function
    Function ChDatCnv(ByVal dat As Double, ByVal dp As Integer) As String
        Return (dat / (10 ^ dp)).ToString(FMT_DP(dp)).PadLeft(8)
    End Function
    ''' <summary>
    ''' Digital出力から尚且つDIGの場合値をInt32に変換
    ''' </summary>
    Function ChDatCnvDigiInt(dat As Short, dp As Integer, ch As DispFmtDef.stDispCh) As Integer

        ' Formats dat as display text, then, if that text is numeric, multiplies it back by 10^dp
        ' to give an Integer in the displayed scale. TryParse accepts the leading pad spaces.
        ' Example: dat 1234, dp 2, burnout 0 gives "   12.34", then 1234. Special codes and
        ' unhandled burnout values give non-numeric or empty text, so the raw dat is returned.
        Dim s As String = ChDatCnvDigi(dat, dp, ch)

        Dim dblVal As Double
        If Double.TryParse(s, dblVal) Then
            Return (CDbl(s) * 10 ^ dp)
        Else
            Return dat
        End If

    End Function
    ''' <summary>
    ''' Digital出力から尚且つDIGの場合文字列に変換
    ''' </summary>
    Function ChDatCnvDigi(ByVal dat As Short, ByVal dp As Integer, ByVal ch As DispFmtDef.stDispCh) As String
        Dim ret As String = ""
        ' The special words &H7FFF, &H8000, &H7FFE, &H7FFD and &H8001 are checked before the
        ' channel type and map to ChErrTable entries 0 to 4 in that order.
        Select Case dat
            Case &H7FFF
                ret = ChErrTable(0)
            Case &H8000S
                ret = ChErrTable(1)
            Case &H7FFE
                ret = ChErrTable(2)
            Case &H7FFD
                ret = ChErrTable(3)
            Case &H8001S
                ret = ChErrTable(4)
            Case Else

                ' burnout picks the conversion: 0 to 128 is a plain fixed-point value, 129 a
                ' signed count scaled over recrngL to recrngH, and 130 the same word read as
                ' unsigned. Any other value leaves the result empty.
                Select Case ch.burnout
                    Case 0 To 128 '正通常データ
                        ret = ChDatCnv(dat, dp)
                    Case 129
                        '拡張データ
                        ret = ChDatCnvExt(dat, dp, ch.recrngL, ch.recrngH)
                    Case 130
                        ' Convert.ToString(dat, 16) prints the two's-complement bits, so parsing
                        ' them as UShort reads the word as unsigned: -1 gives "ffff", so 65535,
                        ' and -32766 gives "8002", so 32770.
                        ret = ChDatCnvExt(UShort.Parse(Convert.ToString(dat, 16), Globalization.NumberStyles.HexNumber), dp, ch.recrngL, ch.recrngH)
                    Case Else
                End Select
        End Select
        Return ret
    End Function
    ''' <summary>
    ''' 拡張データから変換
    ''' </summary>
    Function ChDatCnvExt(ByVal dat As Short, ByVal dp As Integer, ByVal Lo As Integer, ByVal Hi As Integer) As String
        ' Maps signed counts linearly so -30000 lands on Lo, +30000 on Hi and 0 on (Lo+Hi)/2. The
        ' result stays in Lo/Hi units, and ChDatCnv then applies dp. Example: Lo 0, Hi 1000, dat
        ' 15000 gives 15000*1000/60000 + 500 = 750.
        Dim d As Double = CDbl(Hi)
        Dim d2 As Double = CDbl(Lo)
        Return ChDatCnv(dat * (d - d2) / 60000.0 - (-30000.0 * Hi - 30000.0 * Lo) / 60000.0, dp)
    End Function

    Function ChDatCnvExt(ByVal dat As UInt16, ByVal dp As Integer, ByVal Lo As Integer, ByVal Hi As Integer) As String
        ' Example: Lo 0, Hi 1000, dat 30000 gives 500. The UShort input admits counts above 32767,
        ' which the signed overload cannot hold.
        Dim d As Double = CDbl(Hi)
        Dim d2 As Double = CDbl(Lo)
        ' Unsigned counts run from 0 at Lo to 60000 at Hi, the inverse of CnvExtToUCnt.
        Return ChDatCnv(dat * (d - d2) / 60000.0 + d2, dp)
    End Function

    ''' <summary>
    ''' Converts a value in range units back to a count for burnout 129 or 130, using the channel's
    ''' recrngL and recrngH. Every other burnout returns dval unchanged.
    ''' </summary>
    Function GetScaleVal(dval As Short, cinf As DispFmtDef.stDispCh) As Integer
        Select Case cinf.burnout
            Case 129
                Return CnvExtToCnt(dval, cinf.dpt, cinf.recrngL, cinf.recrngH)
            Case 130
                Return CnvExtToUCnt(dval, cinf.dpt, cinf.recrngL, cinf.recrngH)
            Case Else
        End Select
        Return dval
    End Function

    'dp = データのDP値(0～6)
    'Lo, Hi = レンジ
    Public Function CnvExtToCnt(dat As Short, dp As Integer, Lo As Integer, Hi As Integer) As Integer
        ' Inverse of the signed ChDatCnvExt: Lo gives -30000 and Hi gives +30000. Example: Lo 0,
        ' Hi 1000, dat 750 gives 45000 - 30000 = 15000. Lo and Hi must differ, since their
        ' difference is the divisor.
        Dim d As Double = CDbl(Hi)
        Dim d2 As Double = CDbl(Lo)
        Return LimitInt32((dat * 60000.0 / (d - d2)) + ((-30000.0 * Hi) - (30000.0 * Lo)) / (d - d2))

    End Function
    '追加関数(無符号)

    Public Function CnvExtToUCnt(dat As Short, dp As Integer, Lo As Integer, Hi As Integer) As Integer
        ' Inverse of the unsigned ChDatCnvExt, reducing to 60000*(dat-Lo)/(Hi-Lo), so Lo gives 0
        ' and Hi gives 60000. Example: Lo 0, Hi 1000, dat 500 gives 30000.
        Dim d As Double = CDbl(Hi)
        Dim d2 As Double = CDbl(Lo)
        Return LimitInt32((dat * 60000.0 / (d - d2)) + ((0.0 * Hi) - (60000.0 * Lo)) / (d - d2))
    End Function

    ''' <summary>
    ''' Rounds half away from zero, then clamps to the Int32 range. Fix truncates toward zero, so
    ''' adding or subtracting 0.5 first turns truncation into rounding: 2.5 becomes 3.0, so 3; -2.5
    ''' becomes -3.0, so -3; 2.4 becomes 2.9, so 2.
    ''' </summary>
    Function LimitInt32(dval As Double) As Integer
        If dval < 0 Then
            dval = dval - 0.5
        Else
            dval = dval + 0.5
        End If
        If dval < Int32.MinValue Then Return Int32.MinValue
        If Int32.MaxValue < dval Then Return Int32.MaxValue
        Return CInt(Fix(dval))
    End Function

    '時間変換
    Function TimeSpanChange(ByVal spn As Long) As Long
        ' Rounds a span up to the next step of 1, 2, 5, 10, 15, 30 or 60: 7 gives 10 and 16 gives
        ' 30. Zero, negative values and values above 60 return 0.
        Dim ret As Long
        If 0 < spn And spn <= 1 Then
            ret = 1
        ElseIf 1 < spn And spn <= 2 Then
            ret = 2
        ElseIf 2 < spn And spn <= 5 Then
            ret = 5
        ElseIf 5 < spn And spn <= 10 Then
            ret = 10
        ElseIf 10 < spn And spn <= 15 Then
            ret = 15
        ElseIf 15 < spn And spn <= 30 Then
            ret = 30
        ElseIf 30 < spn And spn <= 60 Then
            ret = 60
        End If
        Return ret
    End Function
    'ディレクトリ名を取得する
    Function GetDir(ByVal spath As String) As String
        ' Returns the parent directory with a trailing backslash, e.g. dir\file.dat gives dir\.
        Return System.IO.Path.GetDirectoryName(spath) & "\"
    End Function
    'エンディアン変換
    Sub SwapInt32(ByRef a1 As Byte, ByRef a2 As Byte, ByRef a3 As Byte, ByRef a4 As Byte)
        ' Reverses four bytes in place (1 with 4, 2 with 3), converting an Int32 between big- and
        ' little-endian order. SwapInt16 does the same for two bytes.
        SwapInt16(a1, a4)
        SwapInt16(a2, a3)
    End Sub

    Sub SwapInt16(ByRef a1 As Byte, ByRef a2 As Byte)
        Dim at As Byte
        at = a1 : a1 = a2 : a2 = at
    End Sub
    ''MsgBox関数代替
    Function MsgBoxEx(frm As Form, msg As String, styl As MsgBoxStyle, Optional title As String = "") As DialogResult
        ' Shows the program's own message dialog modally over frm. An empty title falls back to
        ' GeneralTbl(4). The dialog is disposed only after ShowDialog has returned its result.
        Dim dlg = New DlgMsgBox
        dlg.LblMsg.Text = msg
        dlg.mbStyle = styl
        If title = "" Then title = GeneralTbl(4)
        dlg.ttl = title
        Dim ret = dlg.ShowDialog(frm)
        dlg.Dispose()
        Return ret

    End Function
    ''ホットキー
    Sub CheckHotKey(key_data As Keys)
        ' Ctrl+Alt is tested before Alt and before Ctrl because a Ctrl+Alt chord also passes both
        ' single-modifier tests. An unlisted Ctrl+Alt key therefore does nothing instead of
        ' falling through. Shift is not masked out, so Shift with any of these keys triggers the
        ' same action.
        Dim ctrl_alt As Keys = (Keys.Control Or Keys.Alt)
        Dim key_val As Keys = key_data And (Keys.KeyCode)
        ' My.Forms.FormMain is the default instance, created on first access if it does not exist
        ' yet.
        Dim main As FormMain = My.Forms.FormMain
        If (key_data And ctrl_alt) = ctrl_alt Then
            Select Case key_val
                'Ctrl + Alt 系
                Case Keys.P 'prev
                    main.MenuUnitePrev.PerformClick()
                Case Keys.N 'next
                    main.MenuUniteNext.PerformClick()
                Case Keys.T 'toolbar
                    main.MenuDispTbar.PerformClick()
                Case Keys.O 'option
                    main.MenuDispOpt.PerformClick()

            End Select
        ElseIf (key_data And Keys.Alt) = Keys.Alt Then
            Select Case key_val
                'Alt + key 系 
                Case Keys.F 'file
                    main.MenuFile.ShowDropDown()
                Case Keys.V 'view
                    main.MenuDisp.ShowDropDown()
                Case Keys.Z 'zoom
                    main.MenuZoom.ShowDropDown()
                Case Keys.E 'evtcmt
                    main.MenuEvtCmt.ShowDropDown()
                Case Keys.L 'language
                    main.MenuLang.ShowDropDown()
                Case Keys.W 'window
                    main.MenuWin.ShowDropDown()
                Case Keys.H 'help
                    main.MenuHelp.ShowDropDown()
                Case Keys.F4 'exit
                    main.MenuFileEnd.PerformClick()
            End Select

        ElseIf (key_data And Keys.Control) = Keys.Control Then
            Select Case key_val
                'Ctrl + key系
                Case Keys.O 'open
                    main.MenuFileOpen.PerformClick()
                Case Keys.S 'save
                    main.MenuFileSave.PerformClick()
                Case Keys.P 'print
                    main.MenuFilePrint.PerformClick()
                Case Keys.Q 'rpro
                    main.MenuFilePro.PerformClick()
                Case Keys.I 'insty
                    main.MenuDispInst.PerformClick()
                Case Keys.E 'event
                    main.MenuDispEvt.PerformClick()
                Case Keys.D
                    main.TbarZoomDot.PerformClick()
                Case Keys.Z
                    main.TbarZoomAll.PerformClick()
                Case Keys.T
                    main.TbarZoomSel.PerformClick()
                Case Keys.N
                    main.TbarZoomMan.PerformClick()
                Case Keys.R
                    main.MenuZoomDef.PerformClick()
                ' Oemplus and OemMinus are the main-keyboard plus and minus keys, not the numeric
                ' keypad ones.
                Case Keys.Oemplus
                    main.MenuCmtSet.PerformClick()
                Case Keys.OemMinus
                    main.MenuCmtDel.PerformClick()
                Case Keys.A
                    main.MenuEvtA.PerformClick()
                Case Keys.M
                    main.MenuEvtE.PerformClick()
                Case Keys.C
                    main.MenuEvtC.PerformClick()
                Case Keys.Left
                    main.MenuSchPrev.PerformClick()
                Case Keys.Right
                    main.MenuSchNext.PerformClick()

            End Select
        Else
            ' Without Ctrl or Alt, F1 to F5 press the Y zoom toolbar buttons.
            Select Case key_val
                Case Keys.F1
                    main.TbarZoomY1.PerformClick()
                Case Keys.F2
                    main.TbarZoomY2.PerformClick()
                Case Keys.F3
                    main.TbarZoomY3.PerformClick()
                Case Keys.F4
                    main.TbarZoomY4.PerformClick()
                Case Keys.F5
                    main.TbarZoomY5.PerformClick()
            End Select
        End If
        main = Nothing
    End Sub
    ''' <summary>
    ''' get tab name
    ''' input is setup channel no.
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetTabName(ByVal vno As Integer) As String

        '1.vnameがセットされていない場合以下の名前を返す
        '  X > No Channnel Enable(general.xml 1)
        '2.他にチャネルでセットされているかどうか;No Channnel Enable(general.xml 1)
        '3. =セットされている場合
        '4. 比較するVnoより若い数字でセットされていれば、その数を１づつ増すvnameの前に付ける
        Dim cnt As Integer = 1
        ' Names tab vno (0 to 7) from gSetup(vno).vname. When another entry has the same name, a
        ' 1-based prefix counts the lower-numbered entries sharing it: if entries 0 and 3 are both
        ' "A", entry 0 gives "1_A" and entry 3 gives "2_A". An empty name gives GeneralTbl(1)
        ' followed by vno+1, e.g. vno 2 gives GeneralTbl(1) & "3".
        Dim hit As Boolean = False
        Const MaxCnt = 7
        If gSetup(vno).vname <> "" Then
            For i = 0 To MaxCnt
                If vno <> i And gSetup(vno).vname = gSetup(i).vname Then
                    hit = True
                    If vno > i Then cnt += 1
                End If
            Next
            If hit = True Then
                Return String.Format("{0}_{1}", cnt, gSetup(vno).vname)
            Else
                Return gSetup(vno).vname
            End If
        Else
            Return GeneralTbl(1) & (vno + 1).ToString
        End If
    End Function


    Function Is64BitOS() As Boolean

        Dim pa As String =
        Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
        ' Any value other than x86 comes from a 64-bit process, which implies a 64-bit OS.
        If pa Is Nothing OrElse pa = "x86" Then
            'PROCESSOR_ARCHITECTURE=x86は、32ビットOS環境と64ビットOS上の32ビットプロセスの場合がある
            'そこで、環境変数"PROCESSOR_ARCHITEW6432"が存在するかどうかで確認する
            Dim pa64 As String = Environment.GetEnvironmentVariable(
                "PROCESSOR_ARCHITEW6432")
            If pa64 Is Nothing OrElse pa64 = "x86" Then
                '環境変数"PROCESSOR_ARCHITEW6432"がないときは32ビットOS
                Return False
            Else
                '環境変数"PROCESSOR_ARCHITEW6432"があるときは64ビットOS
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Get Registry Folder
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetRegistryDir() As String
        ' Wow6432Node is where 64-bit Windows keeps the HKLM Software keys of 32-bit programs, so
        ' the path follows the OS bitness rather than this process's bitness.
        If Is64BitOS() Then
            Return "HKEY_LOCAL_MACHINE\Software\Wow6432Node\VM7000"
        Else
            Return "HKEY_LOCAL_MACHINE\Software\VM7000"
        End If
    End Function
    Function GetAppDataPath(Optional folder1 As String = "", Optional folder2 As String = "") As String
        ' Builds the roaming AppData path plus up to two subfolders and creates it when absent. A
        ' creation failure is shown in a message box and the path is still returned, so callers
        ' may receive a directory that does not exist.
        Dim pad As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If folder1 <> "" Then
            pad = System.IO.Path.Combine(pad, folder1)
        End If

        If folder2 <> "" Then
            pad = System.IO.Path.Combine(pad, folder2)
        End If

        Try
            If System.IO.Directory.Exists(pad) = False Then
                System.IO.Directory.CreateDirectory(pad)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

        Return pad

    End Function


    'AutoScale用の計算関数
    Function AutoScaleCalHeight(inputHeight As Integer, staticASFactor As SizeF) As Integer
        ' Scales a design size by the auto-scale factor. CInt rounds halves to even: 100 * 1.25
        ' gives 125, but 2 * 1.25 = 2.5 gives 2.
        Dim ret As Integer
        With staticASFactor
            ret = CInt(inputHeight * .Height)
        End With
        Return ret
    End Function

    Function AutoScaleCalWidth(inputWidth As Integer, staticASFactor As SizeF) As Integer
        Dim ret As Integer

        With staticASFactor
            ret = CInt(inputWidth * .Width)
        End With
        Return ret
    End Function

    'ダイアログ用
    Function DlgAutoScaleCalHeight(inputHeight As Integer, myForm As Form, staticASFactor As SizeF) As Integer
        ' Derives the factor from the dialog's own current auto-scale dimensions divided by
        ' staticASFactor and by 100. Example: a height of 120 with staticASFactor.Height 0.96
        ' gives 1.25, so 80 becomes 100.
        Dim ret As Integer
        Dim myFactor As Single

        With myForm.CurrentAutoScaleDimensions
            myFactor = .Height / staticASFactor.Height / 100 '100は一＝100を意味する
        End With
        ret = CInt(inputHeight * myFactor)
        Return ret

    End Function
    ''' <summary>
    ''' Same computation as DlgAutoScaleCalHeight, on the width axis.
    ''' </summary>
    Function DlgAutoScaleCalWidth(inputWidth As Integer, myForm As Form, staticASFactor As SizeF) As Integer
        Dim ret As Integer
        Dim myFactor As Single

        With myForm.CurrentAutoScaleDimensions
            myFactor = .Width / staticASFactor.Width / 100 '100は一＝100を意味する
        End With
        ret = CInt(inputWidth * myFactor)
        Return ret

    End Function

    ''' <summary>
    ''' テキストボックスカラムを追加する。(データグリッドビュー用)
    ''' </summary>
    ''' <param name="dgvex"></param>
    ''' <param name="title">タイトル</param>
    ''' <param name="wid">列幅</param>
    ''' <remarks></remarks>
    Sub AddTextBoxColumn(dgvex As ClsDgvEx, title As String, dga As DataGridViewContentAlignment, staticASFactor As SizeF, wid As Integer)
        ' Adds an editable, unsortable, non-resizable text column with a white background and a
        ' centred header. The width is scaled through AutoScaleCalWidth but never falls below the
        ' column's MinimumWidth.
        Dim nwcol As New DataGridViewTextBoxColumn With { _
             .HeaderText = title _
             , .ReadOnly = False _
             , .Frozen = False _
             }


        With nwcol
            .DefaultCellStyle.BackColor = Color.White
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = dga
            .Width = Math.Max(.MinimumWidth, AutoScaleCalWidth(wid, staticASFactor))
        End With

        dgvex.Columns.Add(nwcol)

    End Sub

    Sub DlgAddTextBoxColumn(dgvex As ClsDgvEx, title As String, dga As DataGridViewContentAlignment, ByRef myForm As Form, staticASFactor As SizeF, wid As Integer)
        ' Differs from AddTextBoxColumn only in scaling the width from myForm's own auto-scale
        ' dimensions through DlgAutoScaleCalWidth.
        Dim nwcol As New DataGridViewTextBoxColumn With { _
             .HeaderText = title _
             , .ReadOnly = False _
             , .Frozen = False _
             }

        With nwcol
            .DefaultCellStyle.BackColor = Color.White
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = dga
            .Width = Math.Max(.MinimumWidth, DlgAutoScaleCalWidth(wid, myForm, staticASFactor))
        End With

        dgvex.Columns.Add(nwcol)

    End Sub


    ''' <summary>
    ''' ボタンカラムを追加する。(データグリッドビュー用)
    ''' </summary>
    ''' <param name="dgvex"></param>
    ''' <param name="title">タイトル</param>
    ''' <param name="dga">位置</param>
    ''' <param name="staticASFactor">自動スケール係数</param>
    ''' <param name="wid">列幅</param>
    ''' <remarks></remarks>
    Sub AddButtonColumn(dgvex As ClsDgvEx, title As String, dga As DataGridViewContentAlignment, staticASFactor As SizeF, wid As Integer)
        ' Button counterpart of AddTextBoxColumn, using DataGridViewDisableButtonColumn with the
        ' same styling and minimum-width rule.
        Dim btcl As New DataGridViewDisableButtonColumn With { _
             .HeaderText = title _
             , .ReadOnly = False _
             , .Frozen = False _
             }

        With btcl
            .DefaultCellStyle.BackColor = Color.White
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = dga
            .Width = Math.Max(.MinimumWidth, AutoScaleCalWidth(wid, staticASFactor))
        End With

        dgvex.Columns.Add(btcl)

    End Sub

    Sub DlgAddButtonColumn(dgvex As ClsDgvEx, title As String, dga As DataGridViewContentAlignment, ByRef myForm As Form, staticASFactor As SizeF, wid As Integer)
        ' Dialog variant of AddButtonColumn, sizing the width through DlgAutoScaleCalWidth.
        Dim btcl As New DataGridViewDisableButtonColumn With { _
             .HeaderText = title _
             , .ReadOnly = False _
             , .Frozen = False _
             }

        With btcl
            .DefaultCellStyle.BackColor = Color.White
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = dga
            .Width = Math.Max(.MinimumWidth, DlgAutoScaleCalWidth(wid, myForm, staticASFactor))
        End With

        dgvex.Columns.Add(btcl)

    End Sub


    ''' <summary>
    ''' マネージャー(update)
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <remarks></remarks>
    Public Sub ReadFDAManageFileSub(fno As Integer, ByRef seclst() As FileFmtDef.stSecList)
        ' Reads records from an already opened file number until EOF, growing seclst by one per
        ' record. Fields are read with Input in exactly the order WriteFDAManageFileSub writes
        ' them. The count of siginf triplets comes from the stSecList(0) constructor, so the
        ' writer and reader agree only while it is unchanged. An empty file leaves seclst as the
        ' caller passed it.
        Dim i As Integer
        'update for .net

        Dim lcid As Integer = GetUserLCID()
        Dim localeInf As New System.Globalization.CultureInfo(lcid)
        If localeInf.NumberFormat.NumberDecimalSeparator = "," Then
        End If

        While Not (EOF(fno))
            ReDim Preserve seclst(i)
            seclst(i) = New FileFmtDef.stSecList(0)
            With seclst(i)
                Input(fno, .crcsts)
                Input(fno, .mcninf)
                Input(fno, .rectyp)
                Input(fno, .batinf)
                Input(fno, .recstr)
                Input(fno, .recend)
                Input(fno, .orgend)
                For s = 0 To .siginf.Length - 1
                    Input(fno, .siginf(s).user)
                    Input(fno, .siginf(s).sts)
                    Input(fno, .siginf(s).time)
                Next
                Input(fno, .secnam)
            End With
            i += 1
        End While
    End Sub
    ''' <summary>
    ''' Writes each entry's fields with comma-separated Write calls and ends the record with
    ''' WriteLine on secnam, giving one line per entry for ReadFDAManageFileSub. seclst must hold an
    ''' array, since its Length is read directly.
    ''' </summary>
    Public Sub WriteFDAManageFileSub(fno As Integer, ByRef seclst() As FileFmtDef.stSecList)
        Dim i As Integer
        For i = 0 To seclst.Length - 1
            With seclst(i)
                Write(fno, .crcsts)
                Write(fno, .mcninf)
                Write(fno, .rectyp)
                Write(fno, .batinf)
                Write(fno, .recstr)
                Write(fno, .recend)
                Write(fno, .orgend)
                For s = 0 To .siginf.Length - 1
                    Write(fno, .siginf(s).user)
                    Write(fno, .siginf(s).sts)
                    Write(fno, .siginf(s).time)
                Next
                WriteLine(fno, .secnam)
            End With
        Next

    End Sub

    'recorder file
    Public Sub ReadFDARecoderFileSub(fno As Integer, ByRef reclst() As FileFmtDef.stRecList)
        ' Same pattern as ReadFDAManageFileSub for recorder entries: name, memo and dir per
        ' record, matching the stRecList overload of WriteFDAManageFileSub.
        Dim i As Integer

        'update for .net

        Dim lcid As Integer = GetUserLCID()
        Dim localeInf As New System.Globalization.CultureInfo(lcid)
        If localeInf.NumberFormat.NumberDecimalSeparator = "," Then
        End If

        While Not (EOF(fno))
            ReDim Preserve reclst(i)
            reclst(i) = New FileFmtDef.stRecList(0)
            With reclst(i)
                Input(fno, .name)
                Input(fno, .memo)
                Input(fno, .dir)
            End With
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Overload for recorder lists. A Nothing list writes nothing, and each entry becomes one line
    ''' of name, memo and dir.
    ''' </summary>
    Public Sub WriteFDAManageFileSub(fno As Integer, ByRef reclst() As FileFmtDef.stRecList)
        Dim i As Integer
        If reclst Is Nothing Then Exit Sub
        For i = 0 To reclst.Length - 1
            With reclst(i)
                Write(fno, .name)
                Write(fno, .memo)
                WriteLine(fno, .dir)
            End With
        Next

    End Sub
    ''' <summary>
    ''' ディレクトリをコピーする
    ''' </summary>
    ''' <param name="sourceDirName">コピーするディレクトリ</param>
    ''' <param name="destDirName">コピー先のディレクトリ</param>
    Public Sub CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String, Optional ByVal sourceNest As Boolean = False)
        'コピー元のディレクトリが存在するか調べる
        If Not System.IO.Directory.Exists(sourceDirName) Then
            ' A missing source ends the copy without creating anything. Files overwrite same-named
            ' ones at the destination. Subfolders are copied only when sourceNest is True, and the
            ' recursive call passes True so every deeper level follows. Any failure shows a
            ' message box and stops, leaving already copied files in place.
            Exit Sub
        End If

        'コピー先のディレクトリがないときは作る
        If Not System.IO.Directory.Exists(destDirName) Then
            System.IO.Directory.CreateDirectory(destDirName)
            If System.IO.Directory.Exists(sourceDirName) Then
                ' A newly created destination takes the source folder's attributes, such as Hidden
                ' or ReadOnly.
                System.IO.File.SetAttributes(destDirName, System.IO.File.GetAttributes(sourceDirName))

            End If

        End If

        '末尾が"\"でなければ付加する
        If destDirName(destDirName.Length - 1) <> _
                System.IO.Path.DirectorySeparatorChar Then
            destDirName = destDirName & System.IO.Path.DirectorySeparatorChar
        End If
        Try

            'コピー先にコピー元のディレクトリとファイルをコピー
            'コピー元のディレクトリにあるファイルをコピー
            Dim fileName As String
            For Each fileName In System.IO.Directory.GetFiles(sourceDirName)
                System.IO.File.Copy(fileName, destDirName & _
                    System.IO.Path.GetFileName(fileName), True)
            Next

            'サブディレクトリがあれば再帰的にコピーする
            If sourceNest Then
                Dim dirName As String
                For Each dirName In System.IO.Directory.GetDirectories(sourceDirName)
                    CopyDirectory(dirName, destDirName & _
                        System.IO.Path.GetFileName(dirName), True)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' ディレクトリを丸ごと移動する
    ''' </summary>
    ''' <param name="sourceDirName">移動するディレクトリ</param>
    ''' <param name="destDirName">移動先のディレクトリ</param>
    Public Sub MoveDirectory(ByVal sourceDirName As String, _
            ByVal destDirName As String, Optional ByVal destDelete As Boolean = False)
        '移動先のディレクトリがないときは作る
        If Not System.IO.Directory.Exists(destDirName) Then
            ' Moves files one at a time and always recurses into subfolders, passing True so each
            ' emptied source subfolder is deleted. The top source folder is deleted only when
            ' destDelete is True. File.Move does not overwrite, so an existing file at the
            ' destination raises an exception that reaches the caller after earlier files have
            ' already moved.
            System.IO.Directory.CreateDirectory(destDirName)
            System.IO.File.SetAttributes(destDirName, _
                System.IO.File.GetAttributes(sourceDirName))
        End If

        '末尾が"\"でなければ付加する
        If destDirName(destDirName.Length - 1) <> _
                System.IO.Path.DirectorySeparatorChar Then
            destDirName = destDirName & System.IO.Path.DirectorySeparatorChar
        End If

        '移動先にコピー元のディレクトリとファイルを移動
        'コピー元のディレクトリにあるファイルを移動
        Dim filename As String
        For Each filename In System.IO.Directory.GetFiles(sourceDirName)
            System.IO.File.Move(filename, destDirName & _
                System.IO.Path.GetFileName(filename))
        Next

        'コピー元のサブディレクトリを移動
        Dim dirName As String
        For Each dirName In System.IO.Directory.GetDirectories(sourceDirName)
            MoveDirectory(dirName, destDirName & _
                System.IO.Path.GetFileName(dirName), True)
        Next

        If destDelete Then
            '空になったコピー元ディレクトリを削除する
            System.IO.Directory.Delete(sourceDirName, True)
        End If
    End Sub
    ''' <summary>
    ''' Seconds since UnixEpoch. Subtract ignores DateTimeKind, so a local time is treated as if it
    ''' were UTC. CType to Long rounds fractional seconds to the nearest whole, halves to even.
    ''' </summary>
    Public Function ToUnixTime(ByVal dateTime As DateTime) As Long
        Dim ts As TimeSpan = dateTime.Subtract(UnixEpoch)

        Return CType(ts.TotalSeconds, Long)
    End Function
    ''' <summary>
    ''' Inverse of ToUnixTime. The result has Kind Utc because UnixEpoch does.
    ''' </summary>
    Public Function FromUnixTime(ByVal unixTime As Long) As DateTime
        Dim dateTime As DateTime = UnixEpoch.AddSeconds(unixTime)

        Return dateTime
    End Function

    ''' <summary>
    ''' ドングルをチェックする
    ''' </summary>
    Public Function CheckDongle(frm As Form) As Integer
        ' Repeats the Is64BitOS test inline to choose the 32- or 64-bit dongle entry points.
        ' Returns 0 when a dongle opens, and -1 otherwise after a message has been shown.
        Dim ret As Integer
        Dim pa As String = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
        If pa Is Nothing OrElse pa = "x86" Then
            Dim pa64 As String = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432")
            If pa64 Is Nothing OrElse pa64 = "x86" Then
                Console.WriteLine("32ビットOSです。")
                ret = DongleX86(frm)
            Else
                Console.WriteLine("64ビットOSです。")
                ret = DongleX64(frm)
            End If
        Else
            Console.WriteLine("64ビットOSです。")
            ret = DongleX64(frm)
        End If
        Return ret
    End Function

    Private Function DongleX86(frm As Form) As Integer
        Dim hid As Integer
        Dim ret As Integer
        ' Find returns the number of dongles or a negative error. A negative result is shown with
        ' the code appended, and zero shows another message. Otherwise devices 1 to cnt are opened
        ' in turn, and the first non-negative handle is closed at once and reported as success.
        ' Reusing cnt for the handle does not disturb the loop, because the For bound is evaluated
        ' once.
        Dim cnt As Object = DongleModule.RY2_Find_x86()
        Dim msg As String
        If cnt < 0 Then
            msg = GetXmlMsg(gCulture, "msg", 36)
            MsgBoxEx(frm, msg & cnt, MsgBoxStyle.Exclamation)
            ret = -1
        ElseIf cnt = 0 Then
            msg = GetXmlMsg(gCulture, "msg", 30)
            MsgBoxEx(frm, msg, MsgBoxStyle.Exclamation)
            ret = -1
        Else
            For i As Integer = 1 To CInt(cnt)
                cnt = DongleModule.RY2_Open_x86(i, CInt(seed), hid)
                If Not (cnt < 0) Then
                    DongleModule.RY2_Close_x86(CInt(cnt))
                    Return 0
                End If
            Next
            msg = GetXmlMsg(gCulture, "msg", 31)
            MsgBoxEx(frm, msg, MsgBoxStyle.Exclamation)
            ret = -1
        End If
        Return ret
    End Function

    Private Function DongleX64(frm As Form) As Integer
        Dim hid As Integer
        Dim ret As Integer
        ' Same flow as DongleX86 through the x64 entry points, except that the final failure
        ' message uses the Critical style instead of Exclamation.
        Dim cnt As Object = DongleModule.RY2_Find_x64()
        Dim msg As String
        If cnt < 0 Then
            msg = GetXmlMsg(gCulture, "msg", 36)
            MsgBoxEx(frm, msg & cnt, MsgBoxStyle.Exclamation)
            ret = -1
        ElseIf cnt = 0 Then
            msg = GetXmlMsg(gCulture, "msg", 30)
            MsgBoxEx(frm, msg, MsgBoxStyle.Exclamation)
            ret = -1
        Else
            For i As Integer = 1 To CInt(cnt)
                cnt = DongleModule.RY2_Open_x64(i, CInt(seed), hid)
                If Not (cnt < 0) Then
                    DongleModule.RY2_Close_x64(CInt(cnt))
                    Return 0
                End If
            Next
            msg = GetXmlMsg(gCulture, "msg", 31)
            MsgBoxEx(frm, msg, MsgBoxStyle.Critical)
            ret = -1
        End If
        Return ret
    End Function

    ''' <summary>
    ''' セルを結合して描画する(データグリッドビュー用)
    ''' </summary>
    Public Sub MergeCell(ByRef dgv As DataGridView, ByRef e As DataGridViewCellPaintingEventArgs, Cell1 As Point, Cell2 As Point)
        ' Whenever any cell inside the block from Cell1 (top-left, X column, Y row) to Cell2
        ' (bottom-right) is painted, the whole block is painted as one cell. Handled is set so
        ' default painting is skipped. The position is measured from the first displayed row and
        ' column: one loop subtracts heights of rows scrolled above the block, and the other adds
        ' heights of displayed rows above it. The column loops do the same for widths.
        If e.RowIndex >= Cell1.Y AndAlso e.RowIndex <= Cell2.Y AndAlso e.ColumnIndex >= Cell1.X AndAlso e.ColumnIndex <= Cell2.X Then
            Dim rect As Rectangle
            rect = New Rectangle()
            rect.X = 0
            rect.Y = 0
            rect.Width = 0
            rect.Height = 0
            Dim i As Integer
            Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
            Dim txt As String
            For i = Cell1.Y + 1 To dgv.FirstDisplayedScrollingRowIndex
                If i > 0 AndAlso dgv.Columns(Cell1.X).Visible Then
                    rect.Y -= dgv(Cell1.X, i - 1).Size.Height
                End If
            Next
            For i = dgv.FirstDisplayedScrollingRowIndex + 1 To Cell1.Y
                If i > 0 AndAlso dgv.Columns(Cell1.X).Visible Then
                    rect.Y += dgv(Cell1.X, i - 1).Size.Height
                End If
            Next
            For i = Cell1.X + 1 To dgv.FirstDisplayedScrollingColumnIndex
                If i > 0 AndAlso dgv.Columns(i - 1).Visible Then
                    rect.X -= dgv(i - 1, Cell1.Y).Size.Width
                End If
            Next
            For i = dgv.FirstDisplayedScrollingColumnIndex + 1 To Cell1.X
                If i > 0 AndAlso dgv.Columns(i - 1).Visible Then
                    rect.X += dgv(i - 1, Cell1.Y).Size.Width
                End If
            Next
            ' Height is summed down column Cell2.X and width across row Cell2.Y. Example: Cell1
            ' (0,0), Cell2 (1,0), rows 20 high, columns 50 wide, nothing scrolled gives a 100 by
            ' 20 block placed at (1,1).
            For i = Cell1.Y To Cell2.Y
                rect.Height += dgv(Cell2.X, i).Size.Height
            Next
            For i = Cell1.X To Cell2.X
                rect.Width += dgv(i, Cell2.Y).Size.Width
            Next
            ' Subtracting the hidden width of a partly scrolled first column keeps the block
            ' aligned with the visible grid.
            rect.X += 1 - dgv.FirstDisplayedScrollingColumnHiddenWidth
            rect.Y += 1
            brush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, SystemColors.ControlLightLight, SystemColors.Control, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            brush.GammaCorrection = True
            e.Graphics.FillRectangle(brush, rect)
            e.Graphics.DrawRectangle(New Pen(dgv.GridColor), rect)
            brush.Dispose()
            ' The text drawn is the value of the cell now being painted, centred across the whole
            ' block.
            txt = CStr(dgv(e.ColumnIndex, e.RowIndex).Value)
            TextRenderer.DrawText(e.Graphics, txt, e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' ファイルにアクセス権を追加する(ACLの無い環境では何もしない)
    ''' </summary>
    Public Sub AddFileSecurity(ByVal fileName As String, ByVal account As String, ByVal rights As System.Security.AccessControl.FileSystemRights, ByVal controlType As System.Security.AccessControl.AccessControlType)
        ' Adds the rule to the file's existing ACL rather than replacing it. Only
        ' PlatformNotSupportedException is swallowed, so a missing file or a denied access still
        ' raises an exception.
        Try
            Dim fSecurity As System.Security.AccessControl.FileSecurity = File.GetAccessControl(fileName)
            fSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(account, rights, controlType))
            File.SetAccessControl(fileName, fSecurity)
        Catch ex As PlatformNotSupportedException
        End Try
    End Sub
End Module
