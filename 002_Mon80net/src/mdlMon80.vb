Module mdlMon80

    Friend GL As Globales

    Friend Structure Globales
        Public RutaApp As String
        Public Sts As Str_Sts
    End Structure

    Friend Structure Str_Sts
        ''' <summary>
        ''' Index in Form1's list of the monitor the motor polls next.
        ''' </summary>
        Public iM As Integer
        Public Port As Str_PuertoSerie
    End Structure

    ''' <summary>
    ''' Driver settings taken from the monitor being polled.
    ''' </summary>
    Friend Structure Str_PuertoSerie
        Public Baudios As Integer
        Public COM As Integer
        Public Par As IO.Ports.Parity
        Public StpB As IO.Ports.StopBits
    End Structure

End Module
