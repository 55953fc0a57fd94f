''' <summary>
''' Shared constants: the data file name, a version string and a website.
''' </summary>
Module Globals
    Public Const xmlFilename As String = "PD-Shopper.xml"
    Public Const AppVersion As String = "1.0"
    Public Const WEBSITE As String = "pda.shopper.example"
End Module
