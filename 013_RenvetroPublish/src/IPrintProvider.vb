' Printing contract that holds printer settings and offers print and preview calls.
Imports System.Drawing.Printing

Public Interface IPrintProvider

    Property PrinterSettings() As PrinterSettings
    Sub Print()
    Sub Preview()

End Interface
