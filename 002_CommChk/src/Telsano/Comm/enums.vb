Option Explicit On

' ---------------------- C u s t o m   D a t a   T y p e s ----------------------

Namespace Telsano.Comm

    ' parity bit
    Public Enum AwParity
        None
        Odd
        Even
        Mark
        Space
    End Enum

    ' stop bits
    Public Enum AwStopBits
        ''' <summary>
        ''' Values start at 0, so One is 0, not the number of stop bits.
        ''' </summary>
        One
        OnePointFive
        Two
    End Enum

    ''' <summary>
    ''' Values equal the bit count, so CInt(AwDataBits.Seven) gives 7.
    ''' </summary>
    Public Enum AwDataBits
        Four = 4
        Five = 5
        Six = 6
        Seven = 7
        Eight = 8
    End Enum

    ' flow control
    Public Enum AwHandshake
        None
        XOnXOff
        RtsCts
        DtrDsr
    End Enum

End Namespace


Namespace Telsano.ExEncoding

    ' types of coding schemes
    Public Enum AwCodeType
        Ascii
        Iso
        Eia
    End Enum

End Namespace
