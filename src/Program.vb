''' <summary>
''' Runs the Windows Forms message loop on a new ImageViewerForm until that form closes.
''' </summary>
Friend Module Program
    <STAThread>
    Friend Sub Main()
        Application.Run(New ImageViewerForm())
    End Sub
End Module
