Imports System.Xml

''' <summary>
''' メッセージファイル(lang\[カルチャ]\general.xml)と設定ファイル(setting.xml)の読込
''' </summary>
Module XmlModule
    ''' <summary>
    ''' Holds one parsed document per culture. A culture whose file failed to load is stored as
    ''' Nothing, so its file is not retried and every lookup for it returns empty.
    ''' </summary>
    Private msgDocs As New Dictionary(Of String, XmlDocument)

    ''' <summary>
    ''' 言語フォルダ(カルチャ名ごとに general.xml を持つ)
    ''' </summary>
    Public Function GetLangDir() As String
        Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "lang")
    End Function

    Private Function GetMsgDoc(ByVal culture As String) As XmlDocument
        Dim doc As XmlDocument = Nothing
        ' TryGetValue also finds cached Nothing entries, so only the first call for each culture
        ' reads the file.
        If Not msgDocs.TryGetValue(culture, doc) Then
            doc = New XmlDocument
            Try
                doc.Load(System.IO.Path.Combine(GetLangDir(), culture, "general.xml"))
            Catch ex As Exception
                doc = Nothing
            End Try
            msgDocs(culture) = doc
        End If
        Return doc
    End Function

    ''' <summary>
    ''' メッセージ取得(見つからなければ空文字)
    ''' </summary>
    Public Function GetXmlMsg(ByVal culture As String, ByVal tag As String, ByVal index As Integer) As String
        Dim doc As XmlDocument = GetMsgDoc(culture)
        If doc Is Nothing Then Return ""
        ' Selects the first element named by tag whose no attribute equals index, e.g.
        ' /general/AlmTable[@no='2'] for tag AlmTable and index 2.
        Dim node As XmlNode = doc.SelectSingleNode(String.Format("/general/{0}[@no='{1}']", tag, index))
        If node Is Nothing Then Return ""
        Return node.InnerText
    End Function

    ''' <summary>
    ''' テーブル取得(no順)
    ''' </summary>
    Public Function GetXmlTable(ByVal culture As String, ByVal tag As String) As String()
        Dim lst As New List(Of String)
        Dim doc As XmlDocument = GetMsgDoc(culture)
        If doc IsNot Nothing Then
            Do
                ' Numbers are tried from 0 upward, using the list length as the next number. The
                ' first missing number ends the table, so elements numbered 0, 1 and 3 give two
                ' entries.
                Dim node As XmlNode = doc.SelectSingleNode(String.Format("/general/{0}[@no='{1}']", tag, lst.Count))
                If node Is Nothing Then Exit Do
                lst.Add(node.InnerText)
            Loop
        End If
        ' Returns an empty array, not Nothing, when no entry is found.
        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' 変換テーブルの読込
    ''' </summary>
    Public Sub ReadXmlTables(ByVal culture As String)
        ' A missing table or a missing message file gives an empty array here.
        SignTable = GetXmlTable(culture, "SignTable")
        SignStsTable = GetXmlTable(culture, "SignStsTable")
        SignPrintTable = GetXmlTable(culture, "SignPrintTable")
        SignRecTable = GetXmlTable(culture, "SignRecTable")
        FilterSignTable = GetXmlTable(culture, "FilterSignTable")
        SecLogTable = GetXmlTable(culture, "SecLogTable")
        RecListTable = GetXmlTable(culture, "RecListTable")
        RecTable = GetXmlTable(culture, "RecTable")
        RecTable2 = GetXmlTable(culture, "RecTable2")
        EvtTable = GetXmlTable(culture, "EvtTable")
        AlmTable = GetXmlTable(culture, "AlmTable")
        CycTable = GetXmlTable(culture, "CycTable")
        SeetTable = GetXmlTable(culture, "SeetTable")
        GeneralTbl = GetXmlTable(culture, "GeneralTbl")
        ChErrTable = GetXmlTable(culture, "ChErrTable")
        FMT_DATE = GetXmlTable(culture, "FMT_DATE")
        FMT_TIME = GetXmlMsg(culture, "FMT_TIME", 0)
        Dim cls() As String = GetXmlTable(culture, "ColorTbl")
        ReDim ColorTbl(cls.Length - 1)
        For i As Integer = 0 To cls.Length - 1
            ' Each colour entry needs three comma-separated parts: background, foreground and
            ' name, e.g. 'Black,White,Ink'. A shorter entry throws, and the exception is not
            ' caught here.
            Dim s() As String = cls(i).Split(","c)
            ColorTbl(i).bgcl = ColorTranslator.FromHtml(s(0))
            ColorTbl(i).fgcl = ColorTranslator.FromHtml(s(1))
            ColorTbl(i).cname = s(2)
        Next
    End Sub

    ''' <summary>
    ''' バージョン文字列
    ''' </summary>
    Public Function GetVersionXML() As String
        ' Returns three version fields: major, minor and build.
        Return My.Application.Info.Version.ToString(3)
    End Function

    ''' <summary>
    ''' 設定ファイルの値(ノードが無ければ空文字)
    ''' </summary>
    Public Function GetXmlSetting(ByVal path As String) As String
        ' The file is loaded on every call. A load, parse or path error gives an empty string,
        ' just as a missing node does.
        Dim doc As New XmlDocument
        Try
            doc.Load(FXML_SETING)
            Dim node As XmlNode = doc.SelectSingleNode(path)
            If node IsNot Nothing Then Return node.InnerText
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 設定ファイルへ値を書込
    ''' </summary>
    Public Sub SetXmlSetting(ByVal path As String, ByVal value As String)
        ' The current user, as domain\name, is passed to AddFileSecurity with full control before
        ' the file is loaded. Errors are not caught, and the node must already exist because none
        ' is created.
        AddFileSecurity(FXML_SETING, Environment.UserDomainName & "\" & Environment.UserName, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
        Dim doc As New XmlDocument
        doc.Load(FXML_SETING)
        doc.SelectSingleNode(path).InnerText = value
        doc.Save(FXML_SETING)
    End Sub

    ''' <summary>
    ''' 記録計(0～7)の接続設定
    ''' </summary>
    Public Function ReadXmlSetup(ByVal i As Integer) As stSetup
        Dim ret As New stSetup
        Dim doc As New XmlDocument
        doc.Load(FXML_SETING)
        ' The vm element is chosen by its no attribute. It and all seven children must exist, and
        ' cyc and stno must be integers, or the exception reaches the caller.
        Dim vm As XmlNode = doc.SelectSingleNode(String.Format("/data/vm[@no='{0}']", i))
        With ret
            .vname = vm.SelectSingleNode("name").InnerText
            .cyc = CInt(vm.SelectSingleNode("cyc").InnerText)
            .stno = CInt(vm.SelectSingleNode("stno").InnerText)
            .host = vm.SelectSingleNode("host").InnerText
            .ftpurl = vm.SelectSingleNode("ip").InnerText
            .user = vm.SelectSingleNode("user").InnerText
            .pass = vm.SelectSingleNode("pass").InnerText
        End With
        Return ret
    End Function
End Module
