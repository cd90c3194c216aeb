' Validates index XML files that describe a document split into parts. Each finding is logged
' through mclsLog with a message ID, and any failure makes the check return False. The public
' entry points load files into MSXML 6 documents that allow a DTD but do not resolve externals,
' bind the u and xlink prefixes, and pass nodes to private checkers. The part-to-part checks find
' the content-block with param m1. They compare doc-content properties and titles with the
' previous part, require the m1-13 sub-blocks, and reject deleted files that are mentioned again.
' CheckModifiedFile walks an ordered collection of index files, carrying a path registry and the
' fields mobjSameHref_Old and mobjSameHref_New from one file to the next, so the collection order
' decides which paths later files may refer to.
Option Strict Off
Option Explicit On

Partial Friend Class ChkXML

#Region " 前部との比較 "

    '-----------------------------------------------------------------------------
    '機能:  前部のXMLファイルと比較し、property・titleが変更されていないか
    '
    '返り値:  True...  O.K.
    '             False... エラー
    '-----------------------------------------------------------------------------
    Private Function CheckM1Node_BeforXML(ByRef pobjNodeM1_Target As MSXML2.IXMLDOMNode, _
                                          ByRef pobjNodeM1_Befor As MSXML2.IXMLDOMNode, _
                                          ByRef pstrTargetXMLFileName As String, _
                                          ByRef pstrBeforXMLFileName As String) As Boolean

        ' Pairs each doc-content of the previous file with the first target doc-content whose
        ' resolved xlink:href matches. It then compares their properties other than sequencenumber
        ' in order, and their titles. Every difference is logged and makes the result False, but
        ' scanning goes on so that all differences are reported.
        Dim mobjNodeDocContentsBefor As MSXML2.IXMLDOMNodeList     'doc-content要素(1つ前のファイル)
        Dim mobjNodeDocContentBefor As Object
        Dim mobjNodeDocContentsTarget As MSXML2.IXMLDOMNodeList    'doc-content要素(ターゲット)
        Dim mobjNodeDocContentTarget As Object
        Dim mobjPropertiesBefor As MSXML2.IXMLDOMNodeList          'property要素(1つ前のファイル)
        Dim mobjPropertyBefor As Object
        Dim mobjPropertiesTarget As MSXML2.IXMLDOMNodeList         'property要素(ターゲット)
        Dim mobjPropertyTarget As Object
        Dim mobjTitleBefor As MSXML2.IXMLDOMNode                   'title要素(1つ前のファイル)
        Dim mobjTitleTarget As MSXML2.IXMLDOMNode                  'title要素(ターゲット)
        Dim strHref As String                                      'xlink:href属性の値
        Dim strPathBefor As String
        Dim strPathTarget As String
        Dim strTitleBefor As String
        Dim strTitleTarget As String
        Dim strParam As String                                     'param属性の値
        Dim strSequenceNumber As String
        Dim strMessage As String                                   'ログメッセージ

        ' Starts as True and only the mismatch branches clear it, so files with no doc-content
        ' entries in common pass.
        CheckM1Node_BeforXML = True

        ' The folder is everything before the last backslash, and each file's hrefs are resolved
        ' against its own folder. The names must contain a backslash, or Left receives a negative
        ' length and throws.
        Dim mstrFolderTarget As String = Left(pstrTargetXMLFileName, InStrRev(pstrTargetXMLFileName, "\") - 1)
        Dim mstrFolderBefor As String = Left(pstrBeforXMLFileName, InStrRev(pstrBeforXMLFileName, "\") - 1)

        ' Only doc-content elements that are direct children of a content-block under the m1 node
        ' are compared, and the u prefix must already be bound on the owning document.
        mobjNodeDocContentsTarget = pobjNodeM1_Target.selectNodes(".//u:content-block/u:doc-content")
        mobjNodeDocContentsBefor = pobjNodeM1_Befor.selectNodes(".//u:content-block/u:doc-content")

        Dim strModifiedTarget As String
        Dim strModifiedBefor As String

        For Each mobjNodeDocContentBefor In mobjNodeDocContentsBefor

            ' getAttribute returns DBNull for a missing attribute, so entries without xlink:href
            ' are skipped on both sides.
            If Not IsDBNull(mobjNodeDocContentBefor.getAttribute("xlink:href")) Then

                strHref = Trim(mobjNodeDocContentBefor.getAttribute("xlink:href"))
                strPathBefor = GetWellFormedPath(mstrFolderBefor, strHref)

                For Each mobjNodeDocContentTarget In mobjNodeDocContentsTarget

                    If Not IsDBNull(mobjNodeDocContentTarget.getAttribute("xlink:href")) Then

                        strHref = Trim(mobjNodeDocContentTarget.getAttribute("xlink:href"))
                        ' From here strHref holds the target's href, and that is the value
                        ' reported in every message for this pair.
                        strPathTarget = GetWellFormedPath(mstrFolderTarget, strHref)

                        '同じファイルを指すdoc-content要素の場合
                        If strPathBefor = strPathTarget Then

                            ' The param of the enclosing content-block identifies the item in the
                            ' log messages.
                            strParam = mobjNodeDocContentTarget.parentNode.getAttribute("param")

                            strSequenceNumber = ""
                            mobjPropertyTarget = mobjNodeDocContentTarget.selectSingleNode("u:property[@name = 'sequencenumber']")
                            If mobjPropertyTarget IsNot Nothing Then strSequenceNumber = mobjPropertyTarget.Text

                            mobjPropertiesBefor = mobjNodeDocContentBefor.selectNodes("u:property")
                            mobjPropertiesTarget = mobjNodeDocContentTarget.selectNodes("u:property")

                            'propertyを順に比較する
                            For Each mobjPropertyBefor In mobjPropertiesBefor

                                If mobjPropertyBefor.getAttribute("name") = "sequencenumber" Then
                                    'sequencenumberは比較しない
                                Else
                                    ' The target list is advanced with nextNode, separately from
                                    ' the For Each over the previous file's properties, so
                                    ' properties are paired by position, not by name. Example:
                                    ' previous [sequencenumber, a, b] and target [a,
                                    ' sequencenumber, b] pair a with a and b with b, because a
                                    ' sequencenumber is skipped on either side.
                                    mobjPropertyTarget = mobjPropertiesTarget.nextNode()

                                    ' When the target has no properties left, the remaining
                                    ' properties of the previous file are not reported.
                                    If mobjPropertyTarget IsNot Nothing Then

                                        If mobjPropertyTarget.getAttribute("name") = "sequencenumber" Then

                                            mobjPropertyTarget = mobjPropertiesTarget.nextNode()
                                            ' Continue For resumes the loop over the previous
                                            ' file's properties, so this property goes unreported
                                            ' when the target list ends right after a
                                            ' sequencenumber.
                                            If mobjPropertyTarget Is Nothing Then Continue For

                                            ' modified holds a file path, so each side goes
                                            ' through GetWellFormedPath with its own file's folder
                                            ' and the two results are compared, not the raw text.
                                            If mobjPropertyBefor.getAttribute("name") = "modified" Then
                                                strModifiedTarget = GetWellFormedPath(mstrFolderTarget, mobjPropertyTarget.Text)
                                                strModifiedBefor = GetWellFormedPath(mstrFolderBefor, mobjPropertyBefor.Text)
                                                If strModifiedBefor <> strModifiedTarget Then
                                                    CheckM1Node_BeforXML = False
                                                    strMessage = "8,1)-9,NG,MsgID:08_07,第１部 XML インスタンスにおいて propertyが変更されています。,param='" & strParam & "',xlink:href='" & strHref & "'," & mobjPropertyTarget.getAttribute("name") & "='" & mobjPropertyTarget.Text & "'"
                                                    Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
                                                End If
                                            Else
                                                ' All other properties must match as exact text,
                                                ' including case and whitespace.
                                                If mobjPropertyBefor.Text <> mobjPropertyTarget.Text Then
                                                    CheckM1Node_BeforXML = False
                                                    strMessage = "8,1)-9,NG,MsgID:08_07,第１部 XML インスタンスにおいて propertyが変更されています。,param='" & strParam & "',xlink:href='" & strHref & "'," & mobjPropertyTarget.getAttribute("name") & "='" & mobjPropertyTarget.Text & "'"
                                                    Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
                                                End If
                                            End If

                                        ElseIf mobjPropertyBefor.getAttribute("name") = "modified" Then
                                            ' This is the same path comparison as above, for the
                                            ' case where the target's next property is not
                                            ' sequencenumber.
                                            strModifiedTarget = GetWellFormedPath(mstrFolderTarget, mobjPropertyTarget.Text)
                                            strModifiedBefor = GetWellFormedPath(mstrFolderBefor, mobjPropertyBefor.Text)
                                            If strModifiedBefor <> strModifiedTarget Then
                                                CheckM1Node_BeforXML = False
                                                strMessage = "8,1)-9,NG,MsgID:08_07,第１部 XML インスタンスにおいて propertyが変更されています。,param='" & strParam & "',xlink:href='" & strHref & "'," & mobjPropertyTarget.getAttribute("name") & "='" & mobjPropertyTarget.Text & "'"
                                                Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
                                            End If
                                        Else
                                            If mobjPropertyBefor.Text <> mobjPropertyTarget.Text Then
                                                CheckM1Node_BeforXML = False
                                                strMessage = "8,1)-9,NG,MsgID:08_07,第１部 XML インスタンスにおいて propertyが変更されています。,param='" & strParam & "',xlink:href='" & strHref & "'," & mobjPropertyTarget.getAttribute("name") & "='" & mobjPropertyTarget.Text & "'"
                                                Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
                                            End If
                                        End If

                                    End If
                                End If

                            Next

                            'titleを比較する
                            mobjTitleBefor = mobjNodeDocContentBefor.selectSingleNode("./u:title")
                            ' selectSingleNode returns Nothing when a title is absent, and the
                            ' checks below use that to tell an added title from a changed or
                            ' removed one.
                            mobjTitleTarget = mobjNodeDocContentTarget.selectSingleNode("./u:title")

                            ' A title present only in the target is logged at warning level with
                            ' 08_08, and it still makes the result False.
                            If mobjTitleBefor Is Nothing And mobjTitleTarget IsNot Nothing Then
                                CheckM1Node_BeforXML = False
                                strMessage = "8,1)-9,ワーニング,MsgID:08_08,第１部 XML インスタンスにおいて title要素が追加されています。,param='" & strParam & "',xlink:href='" & strHref & "'"
                                Call Me.mclsLog.SetLogContent(LOG_WARNING_CONTBLK, strMessage, pstrTargetXMLFileName)
                            Else
                                ' A missing title counts as empty text, so a title removed from
                                ' the target, or one whose text differs, is reported as NG 08_06.
                                strTitleBefor = ""
                                If mobjTitleBefor IsNot Nothing Then strTitleBefor = mobjTitleBefor.text
                                strTitleTarget = ""
                                If mobjTitleTarget IsNot Nothing Then strTitleTarget = mobjTitleTarget.text

                                If strTitleBefor <> strTitleTarget Then
                                    CheckM1Node_BeforXML = False
                                    strMessage = "8,1)-9,NG,MsgID:08_06,第１部 XML インスタンスにおいて titleが変更されています。,param='" & strParam & "',xlink:href='" & strHref & "'"
                                    Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
                                End If
                            End If

                            ' Only the first matching target entry is compared for each previous
                            ' entry, and later target entries with the same resolved path are
                            ' ignored.
                            Exit For
                        End If

                    End If

                Next

            End If

        Next

    End Function

#End Region

#Region " 第１部 "

    ''' <summary>
    ''' 【インデックス】 第１部 XMLインスタンスファイルの分割情報記録ファイル 要件チェック
    ''' </summary>
    ''' <param name="pstrFirstXMLFileName">第１部 XMLインスタンスファイルフルパス</param>
    Public Function CheckM1_13NodeFirst(ByRef pstrFirstXMLFileName As String) As Boolean
        ' Checks the first part, which has no predecessor: it loads the file, finds the m1 block
        ' and runs only the m1-13 item check. It returns False without logging when the file fails
        ' to load or has no m1 block.
        Dim mobjDomDoc As New MSXML2.DOMDocument60
        Dim mblnRet As Boolean
        Dim mobjNodeM1_Target As MSXML2.IXMLDOMNode

        Const M1 As String = "//u:document/u:content-block[@param='m1']"

        Dim strMessage As String = Nothing   'メッセージ

        '初期化
        CheckM1_13NodeFirst = False

        'XMLファイルをロードする
        mobjDomDoc.setProperty("ProhibitDTD", False)
        ' With ProhibitDTD set to False, files with a DOCTYPE can load, while resolveExternals set
        ' to False stops the parser from fetching external DTDs or entities.
        mobjDomDoc.resolveExternals = False

        If Not mobjDomDoc.load(pstrFirstXMLFileName) Then
            Exit Function
        End If

        ' The prefixes are bound after load and before any XPath, because every path below uses u:
        ' and selectNodes does not take prefixes from the file itself.
        mobjDomDoc.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")

        'M1要素がない場合、エラー
        If mobjDomDoc.selectNodes(M1).length = 0 Then Exit Function

        ' If there are several m1 blocks, only the first in document order is checked.
        mobjNodeM1_Target = mobjDomDoc.selectSingleNode(M1)

        '第１部のM1.13要素をチェックする
        mblnRet = CheckM1_13Node(mobjNodeM1_Target, pstrFirstXMLFileName)
        If mblnRet = True Then CheckM1_13NodeFirst = True

    End Function

    ''' <summary>
    ''' 【インデックス】 第１部、第２部以降 M1-13要件チェック（項目の有無及び項目名と項目名に合った書式の記載があるかを調べる）
    ''' </summary>
    ''' <param name="pobjNodeM1_Target">ターゲットのM1要素</param>
    ''' <param name="pstrTargetXMLFileName">ターゲットファイル名</param>
    ''' <returns>正しい場合True</returns>
    Private Function CheckM1_13Node(ByRef pobjNodeM1_Target As MSXML2.IXMLDOMNode, _
                                    ByRef pstrTargetXMLFileName As String) As Boolean

        ' Requires all seven sub-blocks, m1-13-01 to m1-13-05 plus the two under m1-13-04. Each
        ' missing item is logged once as NG 08_09, and checking does not stop at the first one.
        Dim strMessage As String        ' ログメッセージ

        ' These paths begin with //, so they are evaluated from the root of the node's document,
        ' not only beneath the passed node.
        Const XPATH_M1_13 As String = "//u:content-block/u:content-block[@param='m1-13']"
        Const XPATH_M1_13_01 As String = XPATH_M1_13 + "/u:content-block[@param='m1-13-01']"
        Const XPATH_M1_13_02 As String = XPATH_M1_13 + "/u:content-block[@param='m1-13-02']"
        Const XPATH_M1_13_03 As String = XPATH_M1_13 + "/u:content-block[@param='m1-13-03']"
        Const XPATH_M1_13_04 As String = XPATH_M1_13 + "/u:content-block[@param='m1-13-04']"
        Const XPATH_M1_13_04_01 As String = XPATH_M1_13_04 + "/u:content-block[@param='m1-13-04-01']"
        Const XPATH_M1_13_04_02 As String = XPATH_M1_13_04 + "/u:content-block[@param='m1-13-04-02']"
        Const XPATH_M1_13_05 As String = XPATH_M1_13 + "/u:content-block[@param='m1-13-05']"

        CheckM1_13Node = True

        ' arrXpath and arrParam are parallel arrays, both with upper bound 6 (seven entries).
        ' Index i must describe the same item in both, because a missing arrXpath(i) is reported
        ' with arrParam(i).
        Dim arrXpath(6) As String   '各項目のXpath

        arrXpath(0) = XPATH_M1_13_01
        arrXpath(1) = XPATH_M1_13_02
        arrXpath(2) = XPATH_M1_13_03
        arrXpath(3) = XPATH_M1_13_04
        arrXpath(4) = XPATH_M1_13_04_01
        arrXpath(5) = XPATH_M1_13_04_02
        arrXpath(6) = XPATH_M1_13_05

        Dim arrParam(6) As String   '項目名の格納配列

        arrParam(0) = "m1-13-01"
        arrParam(1) = "m1-13-02"
        arrParam(2) = "m1-13-03"
        arrParam(3) = "m1-13-04"
        arrParam(4) = "m1-13-04-01"
        arrParam(5) = "m1-13-04-02"
        arrParam(6) = "m1-13-05"

        Dim i As Integer

        'すべての項目名が存在するかを調べる
        For i = 0 To UBound(arrParam)
            ' A nested item such as m1-13-04-01 also fails when its parent m1-13-04 is missing, so
            ' one missing parent produces three messages.
            If pobjNodeM1_Target.selectNodes(arrXpath(i)).length = 0 Then

                'M1-13にcontent-block要素がない場合はエラー
                CheckM1_13Node = False
                strMessage = "8,1)-9,NG,MsgID:08_09,第１部 XML インスタンスにおいて「M1.13 その他」のcontent-block要素またはparam属性が不足しています。,param='" & arrParam(i) & "'"
                Call Me.mclsLog.SetLogContent(LOG_NG_CONTBLK, strMessage, pstrTargetXMLFileName)
            End If
        Next

    End Function

#End Region


#Region " インデックス関係 "

    ''' <summary>
    ''' 【インデックス】 削除項目に前部の情報が残っているか 要件チェック
    ''' </summary>
    ''' <param name="pstrTargetXMLFileName">対象として処理を行いたいファイル名</param>
    ''' <param name="pstrBeforXMLFileName">一つ前のファイル名</param>
    Public Function CheckDeleteInfo(ByRef pstrTargetXMLFileName As String, _
                                    ByRef pstrBeforXMLFileName As String) As Boolean


        ' Loads the previous and target index files, takes the first m1 block of each and hands
        ' them to CheckDelInfo. An empty file name, a load failure or a missing m1 block in either
        ' file returns False with nothing logged.
        Dim mobjNodeM1_Target As MSXML2.IXMLDOMNode     '対象として処理を行いたいファイル
        Dim mobjNodeM1_Befor As MSXML2.IXMLDOMNode      '一つ前のファイル

        CheckDeleteInfo = False

        If Len(pstrTargetXMLFileName) = 0 Then Exit Function
        If Len(pstrBeforXMLFileName) = 0 Then Exit Function

        Dim oMSXMLBefore As New MSXML2.DOMDocument60
        oMSXMLBefore.setProperty("ProhibitDTD", False)
        oMSXMLBefore.resolveExternals = False
        oMSXMLBefore.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        If Not (oMSXMLBefore.load(pstrBeforXMLFileName)) Then Exit Function

        Dim oMSXMLTarget As New MSXML2.DOMDocument60
        oMSXMLTarget.setProperty("ProhibitDTD", False)
        oMSXMLTarget.resolveExternals = False
        '名前空間を設定する
        oMSXMLTarget.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        If Not (oMSXMLTarget.load(pstrTargetXMLFileName)) Then Exit Function

        'M1要素が存在しなければエラー
        If oMSXMLTarget.selectNodes("//u:document/u:content-block[@param='m1']").length = 0 Then
            Exit Function
        End If

        '対象XMLファイルのM1要素（の直接の子であるcontent-block要素）を取得する
        mobjNodeM1_Target = oMSXMLTarget.selectSingleNode("//u:document/u:content-block[@param='m1']")

        'M1要素が存在しなければエラー
        If oMSXMLBefore.selectNodes("//u:document/u:content-block[@param='m1']").length = 0 Then
            Exit Function
        End If
        '前回XMLファイルのM1要素（の直接の子であるcontent-block要素）を取得する
        mobjNodeM1_Befor = oMSXMLBefore.selectSingleNode("//u:document/u:content-block[@param='m1']")

        ' The result is CheckDelInfo's, where True means the target does not mention again any
        ' file deleted in the previous part.
        CheckDeleteInfo = CheckDelInfo(mobjNodeM1_Target, mobjNodeM1_Befor, pstrTargetXMLFileName)

    End Function

    '-----------------------------------------------------------------------------
    '機能: 削除項目に前部の情報が残っているか(ValidCheckで呼ぶ)
    '
    '返り値:  True...  O.K.
    '             False... エラー
    '-----------------------------------------------------------------------------
    Private Function CheckDelInfo(ByRef pobjNodeM1_Target As MSXML2.IXMLDOMNode, _
                                  ByRef pobjNodeM1_Befor As MSXML2.IXMLDOMNode, _
                                  ByRef pstrTargetXMLFileName As String) As Boolean

        ' Returns False without logging when either m1 node is Nothing. Otherwise the result stays
        ' True until a file deleted in the previous part is found again in the target.
        CheckDelInfo = False

        If pobjNodeM1_Target Is Nothing Then Exit Function
        If pobjNodeM1_Befor Is Nothing Then Exit Function

        CheckDelInfo = True

        Dim strMessage As String                           'エラーメッセージ格納用変数
        Dim mobjNodeDocContents1 As MSXML2.IXMLDOMNodeList 'ファイル要素(ターゲット)
        Dim mobjNodeDocContents2 As MSXML2.IXMLDOMNodeList 'ファイル要素(1つ前のファイル)
        Dim objNodeLeaf As MSXML2.IXMLDOMNode

        ' All doc-content elements at any depth under the previous m1 block are examined, not only
        ' those directly under a content-block.
        mobjNodeDocContents2 = pobjNodeM1_Befor.selectNodes(".//u:doc-content")

        '１つ前のファイルでoperation属性の値がdeleteであるdoc-contentの要素を探す。
        For Each mobjNodeDocContent2 As Object In mobjNodeDocContents2

            '削除ファイル名
            Dim strDeleteFileName1 As String = ""

            '対象ファイル名
            Dim strFileLink As String = ""

            Dim mobjNodeOpe As MSXML2.IXMLDOMNode

            '1つ前のファイルの"operation"プロパティを取得する
            mobjNodeOpe = mobjNodeDocContent2.selectSingleNode("u:property[@name = 'operation']")

            '1つ前のファイルの"operation"プロパティがnullでない場合
            If Not ((mobjNodeOpe) Is Nothing) Then

                ' The operation value must be exactly delete; entries with other operations, or
                ' with no operation property, are skipped.
                If mobjNodeOpe.text = "delete" Then

                    ' The deleted file is identified by the text of its modified property as
                    ' written, with no path resolution.
                    If mobjNodeDocContent2.selectSingleNode("u:property[@name = 'modified']") IsNot Nothing Then
                        strDeleteFileName1 = mobjNodeDocContent2.selectSingleNode("u:property[@name = 'modified']").Text
                    Else
                        strDeleteFileName1 = ""
                    End If

                    '"operation"プロパティの値がdeleteである場合
                    strFileLink = ".//u:doc-content[@xlink:href = " & If(InStr(strDeleteFileName1, "'") = 0, "'" & strDeleteFileName1 & "'", """" & strDeleteFileName1 & """") & "]"
                    ' The literal is quoted with apostrophes unless the name contains one, in
                    ' which case double quotes are used; for a'b.pdf the predicate becomes
                    ' @xlink:href = "a'b.pdf". A matching target href logs NG 10_01 and ends the
                    ' whole check at once with False, so later deleted entries are not examined.
                    If pobjNodeM1_Target.selectNodes(strFileLink).length <> 0 Then
                        strMessage = "10,1)-8,NG,MsgID:10_01,前回削除されたファイルに関して、さらなる削除情報が記載されています。," & strDeleteFileName1
                        Call Me.mclsLog.SetLogContent(LOG_NG_ENTATTR, strMessage, pstrTargetXMLFileName)
                        Return False
                    End If

                    ' Separately, every target modified property equal to the deleted name is
                    ' reported. This loop goes on after a hit, so it can log several messages, and
                    ' it clears the result instead of returning.
                    strFileLink = ".//u:doc-content/u:property[@name = 'modified']"

                    mobjNodeDocContents1 = pobjNodeM1_Target.selectNodes(strFileLink)

                    For Each objNodeLeaf In mobjNodeDocContents1
                        'ターゲットのmodifiedプロパティの値を比較
                        If objNodeLeaf.text = strDeleteFileName1 Then
                            strMessage = "10,1)-8,NG,MsgID:10_01,前回削除されたファイルに関して、さらなる削除情報が記載されています。," & strDeleteFileName1
                            Call Me.mclsLog.SetLogContent(LOG_NG_ENTATTR, strMessage, pstrTargetXMLFileName)
                            CheckDelInfo = False
                        End If
                    Next

                End If

            End If

        Next

    End Function

    '-----------------------------------------------------------------------------
    '機能:  削除ファイルか
    '
    '返り値:  True...  O.K.
    '             False... エラー
    '-----------------------------------------------------------------------------
    Private Function CheckDeleteFile(ByRef pobjNodeLeaf As Object) As Boolean

        ' Returns False for Nothing, and for a node whose trimmed operation attribute is delete
        ' and whose xlink:href is present and not blank; every other node returns True. Here
        ' operation is read as an attribute, whereas the other checks read it from a property
        ' child element.
        Const ATTR_XLINK_HREF As String = "xlink:href"          'リンク先
        Const ATTR_OPERATION As String = "operation"            '項目名（名前空間なしver）

        CheckDeleteFile = False

        If pobjNodeLeaf Is Nothing Then Exit Function

        ' Concatenating an empty string turns the DBNull from a missing attribute into text, so
        ' Trim and the comparison do not fail.
        If Trim(pobjNodeLeaf.getAttribute(ATTR_OPERATION) & "") = "delete" Then
            If Not (IsDBNull(pobjNodeLeaf.getAttribute(ATTR_XLINK_HREF))) Then
                If Len(Trim(pobjNodeLeaf.getAttribute(ATTR_XLINK_HREF))) <> 0 Then
                    'リンク先が記録されている削除情報のとき
                    Exit Function
                End If
            End If
        End If

        CheckDeleteFile = True

    End Function

    '-----------------------------------------------------------------------------
    '機能:  修正ファイル情報を記録しているか（プロパティ・項目の変更を記録しているか）
    '
    '引数:  (In)    pcolIndexFiles ..... 対象インデックスファイル (Item:ファイルパス)
    '返り値:  True...  O.K.
    '             False... エラー
    '-----------------------------------------------------------------------------
    Public Function CheckModifiedFile(ByRef pcolIndexFiles As Microsoft.VisualBasic.Collection) As Boolean

        ' Checks the index files of the later parts in collection order with
        ' CheckModifiedFileInfo. They share one path registry, so each file's append, replace and
        ' delete entries can refer to paths registered by earlier files. An empty collection
        ' returns False.
        CheckModifiedFile = False

        If pcolIndexFiles.Count = 0 Then
            Exit Function
        End If

        ' mobjGenerateXml is a new document holding only an xml declaration and an empty root
        ' element, and the same document is passed to every CheckModifiedFileInfo call.
        Dim mobjGenerateXml As New MSXML2.DOMDocument60
        Dim mobjCheckLevel As MSXML2.IXMLDOMNode
        Dim mobjRootNode As MSXML2.IXMLDOMElement
        mobjCheckLevel = mobjGenerateXml.createProcessingInstruction("xml", "version='1.0'")
        mobjGenerateXml.appendChild(mobjCheckLevel)

        mobjRootNode = mobjGenerateXml.createElement("root")
        mobjGenerateXml.appendChild(mobjRootNode)

        '対象文書インデックス１件ごと（第2部以降ごと）にLoop-----------------------
        Dim mmobjTargetXml As New MSXML2.DOMDocument60
        Dim intNum As Integer
        ' colModifiedPath maps each resolved path registered so far to True. It lives for the
        ' whole run and each file changes it in turn.
        Dim colModifiedPath As New Scripting.Dictionary
        Dim blnNG As Boolean    'いずれかのファイルでエラー

        For intNum = 1 To pcolIndexFiles.Count

            With mmobjTargetXml
                '対象インデックスファイルをロードできなければ次へ
                .setProperty("ProhibitDTD", False)
                .resolveExternals = False
                ' The one DOMDocument60 is reloaded for each file; Collection.Item is 1-based,
                ' matching the loop. A file that fails to load is skipped silently and does not
                ' change blnNG.
                If Not .load(pcolIndexFiles.Item(intNum)) Then
                    Continue For
                End If

                ' Every loaded file is checked, and the result is True only when all of them
                ' pass; if no file loads the result stays False.
                blnNG = Not CheckModifiedFileInfo(mmobjTargetXml, _
                                               CStr(pcolIndexFiles.Item(intNum)), _
                                               mobjGenerateXml, colModifiedPath) Or blnNG
                CheckModifiedFile = Not blnNG

            End With
        Next
        mobjRootNode = Nothing
        mobjCheckLevel = Nothing
        mobjGenerateXml = Nothing
    End Function

    '-----------------------------------------------------------------------------
    '機能:  1ファイルの修正ファイル情報(operation・modified・重複参照)をチェック
    '
    '引数:  (In/Out) pcolModifiedPath ..... これまでのファイルで登録されたパス
    '返り値:  True...  O.K.
    '             False... エラー
    '-----------------------------------------------------------------------------
    Private Function CheckModifiedFileInfo(ByRef pobjTargetXml As MSXML2.DOMDocument60, _
                                           ByRef pstrTargetXMLFileName As String, _
                                           ByRef pobjGenerateXml As MSXML2.DOMDocument60, _
                                           ByRef pcolModifiedPath As Scripting.Dictionary) As Boolean

        ' Classifies each doc-content of one index file by its operation property against the
        ' shared path registry, and also detects an href used more than once in the file. Every
        ' problem is logged and sets the result False, and the whole file is still checked.
        Dim strFolder As String = Left(pstrTargetXMLFileName, InStrRev(pstrTargetXMLFileName, "\") - 1)
        Dim objHrefCount As New Scripting.Dictionary    'このファイルでの参照回数
        Dim objModified As MSXML2.IXMLDOMNode
        Dim strOpe, strHref, strPath, strModified As String

        CheckModifiedFileInfo = True

        '前回のファイルで複数箇所から参照されていたパス
        mobjSameHref_Old = mobjSameHref_New
        ' The previous call's mobjSameHref_New becomes mobjSameHref_Old before it is replaced.
        ' Each call therefore sees the paths referenced more than once in the previously checked
        ' file, which relies on CheckModifiedFile calling it once per loaded file, in order.
        mobjSameHref_New = New Scripting.Dictionary

        pobjTargetXml.setProperty("SelectionNamespaces", "xmlns:u='universal' xmlns:xlink='http://www.w3.org/1999/xlink'")
        For Each objDocContent As Object In pobjTargetXml.selectNodes("//u:doc-content")

            strOpe = ""
            If objDocContent.selectSingleNode(POS_NODE_POPERTY_OPE) IsNot Nothing Then strOpe = objDocContent.selectSingleNode(POS_NODE_POPERTY_OPE).text
            strHref = ""
            ' A missing href leaves strHref empty; it is still resolved into strPath and is left
            ' out only of the duplicate-reference count below.
            If Not IsDBNull(objDocContent.getAttribute(POS_ATTR_HREF)) Then strHref = objDocContent.getAttribute(POS_ATTR_HREF)
            strPath = GetWellFormedPath(strFolder, strHref)
            objModified = objDocContent.selectSingleNode(POS_NODE_POPERTY_MOD)
            ' The modified value is resolved against this file's folder in the same way as the
            ' href, so registry lookups compare resolved paths with resolved paths.
            strModified = If(objModified Is Nothing, "", GetWellFormedPath(strFolder, objModified.text))

            Select Case strOpe
                Case POS_ATTRVAL_NEW
                    ' A new entry registers its own path. Assigning through Item adds the key or
                    ' overwrites it, so a repeated path is not an error here.
                    pcolModifiedPath.Item(strPath) = True
                Case POS_ATTRVAL_APPEND, POS_ATTRVAL_REPLACE, POS_ATTRVAL_DELETE
                    'modified値が登録されたパスを指していない
                    If objModified Is Nothing OrElse Not pcolModifiedPath.Exists(strModified) Then
                        CheckModifiedFileInfo = False
                        ' The null-conditional ?.text gives Nothing when modified is absent, and
                        ' that concatenates as empty text.
                        mclsLog.SetLogContent(LOG_NG_MODIFIED, ERRMSG_09_01 & ",xlink:href='" & strHref & "',modified='" & objModified?.text & "'", pstrTargetXMLFileName)
                    End If
                    If strOpe = POS_ATTRVAL_DELETE Then
                        ' A delete removes the modified path, not the entry's own href, so later
                        ' files can no longer refer to that path.
                        If pcolModifiedPath.Exists(strModified) Then pcolModifiedPath.Remove(strModified)
                    Else
                        '前回複数箇所から参照されていたファイルへのappend・replace
                        If mobjSameHref_Old.Exists(strModified) Then
                            ' A path referenced more than once in the previously checked file
                            ' cannot be the target of an append or replace here, which gives
                            ' ERRMSG_09_04.
                            CheckModifiedFileInfo = False
                            mclsLog.SetLogContent(LOG_NG_MODIFIED, ERRMSG_09_04 & ",modified='" & objModified.text & "'", pstrTargetXMLFileName)
                        End If
                        ' append and replace register the entry's own path and leave the modified
                        ' path registered as well.
                        pcolModifiedPath.Item(strPath) = True
                    End If
                Case Else
                    ' Any operation matching none of the four constants, for example a missing
                    ' operation property, is logged with ERRMSG_09_02.
                    CheckModifiedFileInfo = False
                    mclsLog.SetLogContent(LOG_NG_MODIFIED, ERRMSG_09_02 & ",xlink:href='" & strHref & "',operation='" & strOpe & "'", pstrTargetXMLFileName)
            End Select

            '同一ファイルを複数箇所から参照
            If strHref <> "" Then
                ' Reading Item for a key a Scripting.Dictionary lacks adds it with an Empty value,
                ' and Empty + 1 is 1, so the first reference counts as 1 with no Exists check.
                objHrefCount.Item(strPath) = objHrefCount.Item(strPath) + 1
                ' Testing for exactly 2 logs ERRMSG_09_03 once per path however many more
                ' references follow, and records the path in mobjSameHref_New for the next call.
                ' ERRMSG_09_05 is added when the path was also referenced more than once in the
                ' previous file.
                If objHrefCount.Item(strPath) = 2 Then
                    CheckModifiedFileInfo = False
                    mobjSameHref_New.Item(strPath) = True
                    mclsLog.SetLogContent(LOG_NG_MODIFIED, ERRMSG_09_03 & ",xlink:href='" & strHref & "'", pstrTargetXMLFileName)
                    If mobjSameHref_Old.Exists(strPath) Then mclsLog.SetLogContent(LOG_NG_MODIFIED, ERRMSG_09_05 & ",xlink:href='" & strHref & "'", pstrTargetXMLFileName)
                End If
            End If
        Next

    End Function

#End Region

End Class
