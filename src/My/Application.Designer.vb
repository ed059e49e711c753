Option Strict On
Option Explicit On


Namespace My

    'メモ: このファイルは自動生成されました。直接変更しないでください。変更するには、
    ' プロジェクト デザイナーを使用してください (プロジェクトのプロパティに移動するか、ソリューション エクスプローラーで My Project ノードを
    ' ダブルクリックします)。アプリケーション タブで変更を行います。
    '
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Nicoj2Plus.Form1
        End Sub
    End Class
End Namespace
