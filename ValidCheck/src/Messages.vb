''' <summary>
''' Holds the fixed message strings that a validation tool emits, with one constant for each check
''' outcome. Most constants are comma-separated records of five fields: check number, rule
''' reference, severity label, message ID and Japanese message text. The severity field holds NG,
''' エラー (error) or ワーニング (warning), or is empty for informational rows. A few constants are partial
''' records or short text fragments, so their shape differs from the rest.
''' </summary>
Module Messages
    ''' <summary>
    ''' Holds only the check number and rule reference fields, while ERRMSG_01_01 below begins at
    ''' the MsgID field and has no number, rule or severity fields of its own.
    ''' </summary>
    Public Const ERRMSG_01_NUM               As String = "1,1)-1"
    Public Const ERRMSG_01_01                As String = "MsgID:01_01,必要なファイル/フォルダが存在しません。"
    Public Const ERRMSG_01_02                As String = "1,1)-1,NG,MsgID:01_02,DTD/XSDが不正です。"
    ''' <summary>
    ''' Doubled quotes are the Visual Basic escape for a literal quote, so the text shows
    ''' "PathStruct.txt" inside quotation marks.
    ''' </summary>
    Public Const ERRMSG_01_NO_STRUCTFILE     As String = "1,1)-1,エラー,MsgID:01_NO_STRUCTFILE,検証ツールの動作に必要なファイルが見つかりません。検証ツールをインストールしたフォルダに""PathStruct.txt""が存在するか確認してください。ファイルが見つからない場合には検証ツールを再インストールしてください。"
    Public Const ERRMSG_02_01                As String = "2,1)-2,エラー,MsgID:02_01,申請用eCTDデータ内のDTDでMSXML6.0でのパースに失敗しました。index.xmlがDTDに従って作成されていないため以降の処理を中断します。"
    Public Const ERRMSG_02_02                As String = "2,1)-2,エラー,MsgID:02_02,申請用eCTDデータ内のXMLスキーマでMSXML6.0でのパースに失敗しました。jp-regional-index.xmlがスキーマに従って作成されていないため以降の処理を中断します。"
    Public Const ERRMSG_02_03                As String = "2,1)-2,エラー,MsgID:02_03,審査当局が提供するDTDでMSXML6.0でのパースに失敗しました。index.xmlがDTDに従って作成されていないため以降の処理を中断します。"
    Public Const ERRMSG_02_04                As String = "2,1)-2,エラー,MsgID:02_04,審査当局が提供するXMLスキーマでMSXML6.0でのパースに失敗しました。jp-regional-index.xmlがスキーマに従って作成されていないため以降の処理を中断します。"
    ''' <summary>
    ''' Where a rule reference names several rules it separates them with a space, as in "2)-3 8",
    ''' so the record still has five comma-delimited fields.
    ''' </summary>
    Public Const ERRMSG_03_01                As String = "3,2)-3 8,NG,MsgID:03_01,フォルダ名／ファイル名に認められていない文字が含まれています。"
    Public Const ERRMSG_03_02                As String = "3,2)-3 8,NG,MsgID:03_02,実際のフォルダ名／ファイル名に認められていない文字が含まれています。"
    ''' <summary>
    ''' The name limit is counted in characters (64), while ERRMSG_04_02 counts the whole path in
    ''' bytes (230).
    ''' </summary>
    Public Const ERRMSG_04_01                As String = "4,2)-9,NG,MsgID:04_01,フォルダ名／ファイル名の文字数が上限の64文字を超えています。"
    Public Const ERRMSG_04_02                As String = "4,1)-16,NG,MsgID:04_02,パスの文字数が上限の230バイトを超えています。"
    ''' <summary>
    ''' The severity field is empty here, so this row reports the maximum path length as information
    ''' rather than as a failure.
    ''' </summary>
    Public Const ERRMSG_04_03                As String = "4,1)-16,,MsgID:04_03,パスの最大長の情報"
    ''' <summary>
    ''' A bare unit word meaning "characters", not a record.
    ''' </summary>
    Public Const ERRMSG_04_MOJI              As String = "文字"
    Public Const ERRMSG_05_01                As String = "5,2)-12,エラー,MsgID:05_01,参照先のパスが適切でない形式で記載されています。"
    Public Const ERRMSG_06_01                As String = "6,2)-14 15,NG,MsgID:06_01,存在しないフォルダもしくはファイルが参照されています。"
    ''' <summary>
    ''' Same text as ERRMSG_06_01 but with a different rule reference, so the two cases stay
    ''' distinguishable by their MsgID and rule field.
    ''' </summary>
    Public Const ERRMSG_06_02                As String = "6,2)-18 19,NG,MsgID:06_02,存在しないフォルダもしくはファイルが参照されています。"
    Public Const ERRMSG_07_01                As String = "7,2)-6,NG,MsgID:07_01,参照先のファイルの容量が上限の500MBを超えています。"
    Public Const ERRMSG_08_01                As String = "8,1)-3,NG,MsgID:08_01,第１部 XML インスタンスにおいて管理情報部の記載（要素）が不足しています。"
    Public Const ERRMSG_08_02                As String = "8,1)-3,ワーニング,MsgID:08_02,第１部 XML インスタンスにおいて管理情報部が変更されています。"
    Public Const ERRMSG_08_03                As String = "8,1)-4,NG,MsgID:08_03,第１部 XML インスタンスにおいて content-block要素に増減がありました。"
    ''' <summary>
    ''' These two fragments form a sentence around two counts, so 3 + ERRMSG_08_03_FROM + 5 +
    ''' ERRMSG_08_03_TO reads "3要素から5要素になりました。", meaning the count went from 3 elements to 5.
    ''' </summary>
    Public Const ERRMSG_08_03_FROM           As String = "要素から"
    Public Const ERRMSG_08_03_TO             As String = "要素になりました。"
    Public Const ERRMSG_08_04                As String = "8,1)-9,NG,MsgID:08_04,第１部 XML インスタンスにおいて content-block要素のparam属性値が変更されています。"
    Public Const ERRMSG_08_06                As String = "8,1)-9,NG,MsgID:08_06,第１部 XML インスタンスにおいて titleが変更されています。"
    Public Const ERRMSG_08_07                As String = "8,1)-9,NG,MsgID:08_07,第１部 XML インスタンスにおいて propertyが変更されています。"
    Public Const ERRMSG_08_08                As String = "8,1)-9,ワーニング,MsgID:08_08,第１部 XML インスタンスにおいて title要素が追加されています。"
    Public Const ERRMSG_08_09                As String = "8,1)-9,NG,MsgID:08_09,第１部 XML インスタンスにおいて「M1.13 その他」のcontent-block要素またはparam属性が不足しています。"
    Public Const ERRMSG_09_01                As String = "9,1)-5 6 7,NG,MsgID:09_01,適切でないmodified値が記載されています。"
    Public Const ERRMSG_09_02                As String = "9,1)-5 6 7,NG,MsgID:09_02,operationがnew/replace/append/delete以外の値になっています。"
    ''' <summary>
    ''' Message text uses the full-width 、 instead of an ASCII comma, so in the full records here
    ''' ASCII commas appear only as field separators.
    ''' </summary>
    Public Const ERRMSG_09_03                As String = "9,1)-5 6 7,NG,MsgID:09_03,第１部 XML インスタンスにおいて、複数箇所から同一ファイルが参照されています。"
    Public Const ERRMSG_09_04                As String = "9,1)-5 6 7,エラー,MsgID:09_04,前回提出の第１部 XML インスタンスにおいて複数箇所から参照されていたファイルに対し、最新のライフサイクルにおいて appendまたはreplaceされています。"
    Public Const ERRMSG_09_05                As String = "9,1)-5 6 7,エラー,MsgID:09_05,前回および最新のライフサイクルの第１部 XML インスタンスにおいて、複数箇所から同一ファイルが参照されています。"
    Public Const ERRMSG_10_01                As String = "10,1)-8,NG,MsgID:10_01,前回削除されたファイルに関して、さらなる削除情報が記載されています。"
    Public Const ERRMSG_11_01                As String = "11,1)-15,NG,MsgID:11_01,前回以前に削除されたファイルの参照情報が記載されています。"
    Public Const ERRMSG_12_01                As String = "12,1)-11 12,NG,MsgID:12_01,前回以前に削除されたリーフIDが記載されています。"
    Public Const ERRMSG_12_02                As String = "12,1)-11 12,NG,MsgID:12_02,前回以前に使用されていたリーフIDが記載されています。"
    Public Const ERRMSG_12_03                As String = "12,1)-11 12,NG,MsgID:12_03,明示的に削除されていないリーフが未記載です。"
    Public Const ERRMSG_13_01                As String = "13,1)-13 7,NG,MsgID:13_01,存在しないリーフ ID がmodified-file属性に指定されています。"
    ''' <summary>
    ''' Wording close to ERRMSG_09_02, but filed under check 13 with its own rule reference.
    ''' </summary>
    Public Const ERRMSG_13_02                As String = "13,1)-13,NG,MsgID:13_02,new/replace/append/delete以外の値がoperation属性値に記載されています。"
    Public Const ERRMSG_14_01                As String = "14,1)-15,NG,MsgID:14_01,適切でない属性値が存在します。"
    Public Const ERRMSG_14_03                As String = "14,1)-15,NG,MsgID:14_03,適切でない要素の値が存在します。"
    Public Const ERRMSG_14_05                As String = "14,1)-15,NG,MsgID:14_05,適切でない info-type属性値が存在します。"
    Public Const ERRMSG_14_06                As String = "14,1)-15,NG,MsgID:14_06,不適切なcontent-block要素が記載されています。"
    Public Const ERRMSG_14_07                As String = "14,1)-15,NG,MsgID:14_07,必要なcontent-block要素が存在しません。"
    Public Const ERRMSG_14_08                As String = "14,1)-15,ワーニング,MsgID:14_08,6階層以上のcontent-block構造が存在します。"
    Public Const ERRMSG_14_09                As String = "14,1)-15,ワーニング,MsgID:14_09,XMLインスタンスにおいて繰り返し可能な構造要素または属性が変更されています。"
    Public Const ERRMSG_15_01                As String = "15,1)-15,NG,MsgID:15_01,2階層以上の node-extension要素が存在します。"
    Public Const ERRMSG_15_02                As String = "15,1)-15,ワーニング,MsgID:15_02,同じ title のnode-extensionが複数存在します。"
    ''' <summary>
    ''' Has #### in the rule field, an empty severity and no message text, so it carries only the
    ''' fields up to MsgID.
    ''' </summary>
    Public Const ERRMSG_15_03                As String = "15,####,,MsgID:15_03"
    Public Const ERRMSG_16_01                As String = "16,2)-4,NG,MsgID:16_01,記載されているchecksum値と実ファイルのchecksum値が異なります。"
    ''' <summary>
    ''' Checks 17 and 19 also put #### in place of a rule reference while still carrying a warning
    ''' severity.
    ''' </summary>
    Public Const ERRMSG_17_01                As String = "17,####,ワーニング,MsgID:17_01,どこからも参照されていないファイルが存在します。"
    Public Const ERRMSG_19_01                As String = "19,####,ワーニング,MsgID:19_01,PDF注釈チェックは未実施です。"
    Public Const ERRMSG_19_02                As String = "19,####,ワーニング,MsgID:19_02,リーフPDFに注釈等が含まれています。"
    Public Const ERRMSG_19_03                As String = "19,####,ワーニング,MsgID:19_03,バリデーションがタイムアウトしました。"
End Module
