Option Strict Off
Option Explicit On
'ライフサイクルごとのログを管理するクラス
Friend Class LogEachLifecycle
    '重要度(軽い順)
    Friend Shared ReadOnly HANDLE_ORDER() As String = {HANDLE_WARNING, HANDLE_NG, HANDLE_ERROR}

    Private mstrLifeCycle As String
    ''' <summary>
    ''' Log lines in the order added; each is a comma-separated record whose third field is the
    ''' importance, and OutputLog prefixes each one with the lifecycle.
    ''' </summary>
    Private mcolLog As New Collection

    Public Sub SetLifeCycle(ByRef pstrLifeCycle As String)
        mstrLifeCycle = pstrLifeCycle
    End Sub

    Public Sub SetLogContent(ByRef pstrLogContent As String)
        mcolLog.Add(pstrLogContent)
    End Sub

    '=============================================
    'ログ中の最も重い重要度(HANDLESの位置、なければplngWorstのまま)
    '=============================================
    Public Function GetWorstHandle(ByVal plngWorst As Integer) As Integer
        Dim astrField() As String
        For Each strLog As String In mcolLog
            '3番目の項目が重要度
            astrField = Split(strLog, ",")
            ' Lines with fewer than three fields are skipped; an unknown importance gives IndexOf
            ' -1, which Max ignores. For example, a third field of HANDLE_NG raises 0 to 1.
            If UBound(astrField) >= 2 Then plngWorst = Math.Max(plngWorst, Array.IndexOf(HANDLE_ORDER, astrField(2)))
        Next
        Return plngWorst
    End Function

    Public Sub OutputLog(ByRef pobjLog As Scripting.TextStream)
        For Each strLog As String In mcolLog
            ' If SetLifeCycle was never called, the Nothing concatenates as "", and each line then
            ' starts with a comma.
            pobjLog.WriteLine(mstrLifeCycle & "," & strLog)
        Next
    End Sub
End Class
