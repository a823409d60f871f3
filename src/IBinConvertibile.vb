''' <summary>
''' Oggetto che sa scriversi e rileggersi in formato binario, con un numero di versione Int16.
''' </summary>
Public Interface IBinConvertibile

    ''' <summary>
    ''' Scrive lo stato dell'oggetto in binario.
    ''' </summary>
    ''' <param name="wrt">Writer binario</param>
    Sub ConvertiInBin(ByVal wrt As System.IO.BinaryWriter)

    ''' <summary>
    ''' Legge lo stato dell'oggetto dal binario; una versione sconosciuta lancia ErrBinConvVersioneException.
    ''' </summary>
    ''' <param name="rdr">Reader binario</param>
    Sub ConvertiDaBin(ByVal rdr As System.IO.BinaryReader)

End Interface
