Option Strict Off
Option Explicit On
'content-blockチェックのログの種類
Friend Enum LogKind
    ''' <summary>
    ''' Each member takes its number from a content-block log constant.
    ''' </summary>
    ChkXML_Soutai = LOG_NG_CONTBLK
    ChkXML_Warning = LOG_WARNING_CONTBLK
End Enum
