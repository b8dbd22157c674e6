Imports System.IO
Imports System.Runtime.InteropServices

Public Class DlgLogin

    Public fpath As String
    Public chkperm As Boolean
    Public fdaUser As Integer
    Public user As String
    Public opt As String

	''' <summary>
	''' User table filled in DlgLogin_Load and searched by OK_Click, so Load must run before any OK
	''' click.
	''' </summary>
	Private fUsrInf As FileFmtDef.stUsrFile

	''' <summary>
	''' Counts wrong passwords across OK clicks for this dialog instance and is never reset here.
	''' </summary>
	Private ngCnt As Integer = 0
    Private Const NG_MAX As Integer = 10

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click

        Dim i As Integer
        Dim ulvl As Integer = -1
        Dim tmpusr As String

        ' Reads whichever name control DlgLogin_Load made visible for the same fdaUser value.
        If Me.fdaUser = 0 Then
            tmpusr = Me.UsernameComboBox.Text
        Else
            tmpusr = Me.UserNameTextBox.Text
        End If

		' On a match, Exit For leaves i at the matching record, which the password, permission and
		' result steps below rely on; an empty name never matches.
		For i = 0 To Me.fUsrInf.dat.Length - 1
            If tmpusr = SetByteToStr(Me.fUsrInf.dat(i).user) And tmpusr <> "" Then
                ulvl = 0
                Exit For
            End If
        Next

        If ulvl = -1 Then
            Dim msgtxt As String = GetXmlMsg(PublicDefine.gCulture, "msg", 32)
            MsgBoxEx(Me, msgtxt, MsgBoxStyle.Exclamation, "SecureFile")
            Exit Sub
        End If

        If Me.PasswordTextBox.Text <> SetByteToStr(Me.fUsrInf.dat(i).pass) Then
            ngCnt += 1
            ' With NG_MAX at 10, failures one to nine show message 33 and keep the dialog open;
            ' the tenth shows message 34 and closes with DialogResult.No.
            If ngCnt < NG_MAX Then
                Dim msgtxt As String = GetXmlMsg(PublicDefine.gCulture, "msg", 33)
                MsgBoxEx(Me, msgtxt, MsgBoxStyle.Exclamation, "SecureFile")
            Else
                Dim msgtxt As String = GetXmlMsg(PublicDefine.gCulture, "msg", 34)
                MsgBoxEx(Me, msgtxt, MsgBoxStyle.Exclamation, "SecureFile")
                Me.DialogResult = Windows.Forms.DialogResult.No
                Me.Close()
            End If
            Exit Sub
        End If

		' Only checked when chkperm is set: users whose usrlevel is 0 pass, and any other level
		' needs perm(75) equal to 1.
		If Me.chkperm AndAlso Me.fUsrInf.dat(i).usrlevel <> 0 AndAlso Me.fUsrInf.dat(i).perm(75) <> 1 Then
			Dim msgtxt As String = GetXmlMsg(PublicDefine.gCulture, "msg", 35)
			MsgBoxEx(Me, msgtxt, MsgBoxStyle.Exclamation, "SecureFile")
			Exit Sub
		End If

		' user and opt are the values the caller reads after an OK result.
		Me.user = SetByteToStr(Me.fUsrInf.dat(i).user)
		Me.opt = SetByteToStr(Me.fUsrInf.dat(i).optchar)

		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub

	Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
		Me.Close()
	End Sub

	Private Sub DlgLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Me.fUsrInf = New FileFmtDef.stUsrFile(0)

			' Reads one structure's marshalled size, then inverts every byte with Xor &HFF before
			' interpreting it.
			Dim sz As UInteger = CUInt(Marshal.SizeOf(GetType(FileFmtDef.stUsrFile)))
			Dim readBuff(CInt(sz - 1)) As Byte
			Dim fstr As New FileStream(Me.fpath, FileMode.Open, FileAccess.Read)
			fstr.Read(readBuff, 0, CInt(sz))
			fstr.Close()

			For i As Integer = 0 To CInt(sz - 1)
				readBuff(i) = CByte(readBuff(i) Xor &HFF)
			Next

			For i As Integer = 0 To Me.fUsrInf.dat.Length - 1
				' Records start 64 bytes in and are 180 bytes apart, so record 2 gives offset 424.
				Dim ofs As Integer = i * 180 + 64
				SwapInt32(readBuff(ofs), readBuff(ofs + 1), readBuff(ofs + 2), readBuff(ofs + 3))
			Next

			Dim ptr As IntPtr
			' The unmanaged buffer only carries the bytes into PtrToStructure and is freed right
			' after.
			ptr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FileFmtDef.stUsrFile)))
			Marshal.Copy(readBuff, 0, ptr, CInt(sz))
			Me.fUsrInf = CType(Marshal.PtrToStructure(ptr, GetType(FileFmtDef.stUsrFile)), FileFmtDef.stUsrFile)
			Marshal.FreeHGlobal(ptr)

		Catch ex As Exception
			' Close is requested, but the control setup below still runs with the table as it
			' stood.
			MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "SecureFile")
			Me.Close()
		End Try

		If Me.fdaUser = 0 Then
			Me.UserNameTextBox.Visible = False
			Me.UsernameComboBox.Visible = True
			For i As Integer = 0 To Me.fUsrInf.dat.Length - 1
                If SetByteToStr(Me.fUsrInf.dat(i).user) <> "" Then
                    Me.UsernameComboBox.Items.Add(SetByteToStr(Me.fUsrInf.dat(i).user))
                End If
            Next
        Else
            Me.UserNameTextBox.Visible = True
            Me.UsernameComboBox.Visible = False
        End If

    End Sub

End Class
