''' <summary>
''' Costanti condivise dai programmi GIS.
''' </summary>
Public Module Konstants
    'Separatore delle cartelle tra disco, cartella e file
    Public Const k__dsp As String = "\"
End Module
