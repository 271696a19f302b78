''' <summary>e-PAP の起動プログラム。実行ファイル名 (PAP05.EXE / EPAPCLOUD.EXE / EPAPR.EXE) で運用形態が決まります。</summary>
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Jalnorex.Pap05.Framework.UI.Pap05Main.Main(args)
    End Sub
End Module
