' Stand-in for the two related programs Sync.PublicModule starts beside the program (the
' config editor and the installer): it appends the arguments it got to "<its own file>.args"
' beside itself and exits.
Module RelatedProgram
    Sub Main(ByVal args As String())
        Dim self As String = System.Reflection.Assembly.GetEntryAssembly().Location
        System.IO.File.AppendAllText(self & ".args", String.Join(" ", args) & Environment.NewLine)
    End Sub
End Module
