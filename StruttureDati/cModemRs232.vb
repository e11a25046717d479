''' <summary>
''' The serial port of the modem (RS232, 8N1 by default).
''' </summary>
Public Class cModemRs232
    Inherits System.IO.Ports.SerialPort
End Class
