''' <summary>
''' Holds module-wide tab, sheet and page numbers plus a client form.
''' </summary>
Module Run
    Public MajorNo As en.タブボタン_番号
    Public MinorNo As en.タブシート_番号
    Public PageNo As Integer
    Public クライアントForm As Form
End Module
