' Stand-in for Internet Explorer's COM type SHDocVw.WebBrowser, which can't be had here. It holds
' only the member the program touches; nothing creates one under Mono, whose WebBrowser has no
' ActiveX instance.
Namespace SHDocVw
    Public Interface WebBrowser
        ReadOnly Property Document As System.Windows.Forms.HtmlDocument
    End Interface
End Namespace
