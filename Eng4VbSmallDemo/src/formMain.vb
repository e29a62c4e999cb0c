Partial Friend Class formMain
	Inherits System.Windows.Forms.Form

    '----メソッド定義----
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub

End Class
