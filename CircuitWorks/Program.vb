<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CircuitWorks.Tests")>

''' <summary>
''' The program's start: connects the program to the CAD host, then runs the main window, which
''' reads the command line (a file to open, /VIEW or /STANDALONE).
''' </summary>
Module Program

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        swCADFunc.clsSWFunc.CreateInstance(CreateObject(cwOPTDEF.clsOptions.OEMProgId))
        cwOPTDEF.clsOptions.Instance.CurrentLanguage = swCADFunc.clsSWFunc.Instance.CurrentCADLang
        Application.Run(New frmCWMain())
    End Sub

End Module
