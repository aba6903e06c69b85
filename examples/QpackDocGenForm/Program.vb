''' <summary>
''' Opens QpackDocGen's test form, whose Table button makes the HTML table of filter 5 (version 4)
''' and whose Node Data button reads the node data of object 3 (version 4).
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        ' Node Data reads qpack.xml from the folder that the application sets.
        Call New QpackDocGen.cMain().SetAppLocation(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "/")
        System.Windows.Forms.Application.Run(New QpackDocGen.Form1())
    End Sub
End Module
