' Stand-in for the host editor's start: it loads the LMImg plug-in for one image element and opens
' the main window. Arguments: [--mobile] page-file [property-bag.json]
Namespace HostStandIn
    Module Program
        Sub Main(ByVal args() As String)
            Dim files() As String = args.Where(Function(a) Not a.StartsWith("--")).ToArray()
            Application.EnableVisualStyles()
            Application.Run(New MainWindow(args.Contains("--mobile"), If(files.Length > 0, files(0), "page.lmp"), If(files.Length > 1, files(1), "")))
        End Sub
    End Module
End Namespace
