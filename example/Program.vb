' Plays the host's part: sets the RPS\Setup registry values to this program's folder (as the host's
' installation does), creates clsPif, loads the data file named first on the command line, then
' runs "get i s p" and "set i s p value" in the order given, saving the file after each set.
Imports Microsoft.Win32

Module Program

    Function Main(ByVal args() As String) As Integer
        Dim sHere As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Ixdalin\RPS\Setup")
            key.SetValue("RPSPath", sHere)
            key.SetValue("PifDataDir", sHere)
        End Using

        Dim pif As New NET_PDEZ200.clsPif
        Dim sFile As String = args(0)
        Console.WriteLine("LoadPIF " & sFile & ": " & pif.LoadPIF(sFile))
        Dim n As Integer = 1
        While n + 3 < args.Length
            Dim i As Short = CShort(args(n + 1)), s As Short = CShort(args(n + 2)), p As Short = CShort(args(n + 3))
            Dim vValue As Object = Nothing
            If args(n) = "set" Then
                ' "-" passes Nothing, as the host does for the dialog-driven types.
                If args(n + 4) <> "-" Then vValue = args(n + 4)
                Console.WriteLine(String.Format("set {0} {1} {2} {3}: {4}", i, s, p, vValue, pif.SetParam(i, s, p, vValue)))
                Console.WriteLine("SavePIF: " & pif.SavePIF(sFile))
                n += 5
            Else
                Dim rc As Integer = pif.GetParam(i, s, p, vValue)
                If TypeOf vValue Is String() Then vValue = String.Join(",", CType(vValue, String()))
                Console.WriteLine(String.Format("get {0} {1} {2} = {3}: {4}", i, s, p, vValue, rc))
                n += 4
            End If
        End While
        pif.Destroy()
        Return 0
    End Function

End Module
