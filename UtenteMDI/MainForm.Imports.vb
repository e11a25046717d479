Imports System.Drawing.Printing.PrinterSettings
Imports System.Drawing.Printing
Imports GestioneUtenti
Imports AttivazioneProdotti


Partial Public Class MainForm
    Inherits Form


End Class
