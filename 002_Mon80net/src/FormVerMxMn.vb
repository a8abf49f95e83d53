''' <summary>
''' Lists each row's address, EQU, maximum and minimum for one block monitor.
''' </summary>
Public Class FormVerMxMn

End Class
