''' <summary>
''' Control characters that Microsoft.VisualBasic.Constants does not hold.
''' </summary>
Module ControlCharacters
    ''' <summary>
    ''' Start of text (STX): CAnnotation.AnnosXMLSerialize writes it between a line's name and text.
    ''' </summary>
    Public Const vbStx As String = ChrW(2)
End Module
