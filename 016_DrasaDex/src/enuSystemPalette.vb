' Seven palette entries numbered implicitly from 0, so enuSystemPaletteBlue is 6 and the order
' fixes each value.
Imports System.Runtime.InteropServices

<Guid("A4B3D01A-84B5-421B-8BED-6C3E48FAC7BD")>
Public Enum enuSystemPalette
    enuSystemPaletteGreen = 0
    enuSystemPaletteBrightPurple
    enuSystemPaletteDarkRed
    enuSystemPaletteDarkGrey
    enuSystemPaletteBrightRed
    enuSystemPaletteWhite
    enuSystemPaletteBlue
End Enum
