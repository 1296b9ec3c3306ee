' Supplies named character values as parameterless Shared functions: the ASCII control codes 0 to
' 31 and 127, the CR LF pair, and a few punctuation marks. Most codes are paired with an Is test
' that compares a given Char against the matching getter through the Shared Object.Equals. The
' class keeps no state. Each getter either builds its value afresh with Chr or a literal, or
' delegates to another getter. Because several aliases forward to a base member, changing a base
' function also changes what its aliases return.
Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' NotInheritable together with the private constructor means no instance or subclass can exist, so
''' callers reach every other member, all Shared, through the class name.
''' </summary>
Public NotInheritable Class Constantes

#Region " Constructor "

    Private Sub New()
        MyBase.New()
        'Sólo se permite crear objetos de esta clase dentro de ella misma.
    End Sub

#End Region

#Region " Caracteres de control ASCII "

#Region " Carácter NULL "

    ''' <summary>
    ''' Chr returns the same character for codes 0 to 127 whatever the current code page, and every
    ''' Chr call in this class stays inside that range.
    ''' </summary>
    Public Shared Function NULL() As Char

        Return Chr(0)

    End Function

    ''' <summary>
    ''' Returns the same value as NULL, but it repeats Chr(0) instead of delegating, so the two must
    ''' be kept in step by hand.
    ''' </summary>
    Public Shared Function NULL_CHAR() As Char

        Return Chr(0)

    End Function

    ''' <summary>
    ''' Tests against NULL_CHAR rather than NULL; since both return code 0, the result is identical
    ''' either way.
    ''' </summary>
    Public Shared Function Is_NULL_CHAR(ByVal unCaracter As Char) As Boolean

        ' Both Chars are boxed and passed to the Shared Object.Equals, which ends in Char.Equals
        ' and so compares by character value; the result matches unCaracter = NULL_CHAR().
        Return Equals(NULL_CHAR, unCaracter)

    End Function

#End Region

#Region " Carácter SOH "

    ''' <summary>
    ''' Codes 1 to 31 follow in order, one region per code, and each region pairs a getter with an
    ''' Is test of the same shape as this one.
    ''' </summary>
    Public Shared Function SOH() As Char

        Return Chr(1)

    End Function

    Public Shared Function IsSOH(ByVal unCaracter As Char) As Boolean

        ' SOH is called without parentheses, which Visual Basic allows for a parameterless
        ' function, so the character is rebuilt on every test.
        Return Equals(SOH, unCaracter)

    End Function

#End Region

#Region " Carácter STX "

    Public Shared Function STX() As Char

        Return Chr(2)

    End Function

    Public Shared Function IsSTX(ByVal unCaracter As Char) As Boolean

        Return Equals(STX, unCaracter)

    End Function

#End Region

#Region " Carácter ETX "

    Public Shared Function ETX() As Char

        Return Chr(3)

    End Function

    Public Shared Function IsETX(ByVal unCaracter As Char) As Boolean

        Return Equals(ETX, unCaracter)

    End Function

#End Region

#Region " Carácter EOT "

    Public Shared Function EOT() As Char

        Return Chr(4)

    End Function

    Public Shared Function IsEOT(ByVal unCaracter As Char) As Boolean

        Return Equals(EOT, unCaracter)

    End Function

#End Region

#Region " Carácter ENQ "

    Public Shared Function ENQ() As Char

        Return Chr(5)

    End Function

    Public Shared Function IsENQ(ByVal unCaracter As Char) As Boolean

        Return Equals(ENQ, unCaracter)

    End Function

#End Region

#Region " Carácter ACK "

    Public Shared Function ACK() As Char

        Return Chr(6)

    End Function

    Public Shared Function IsACK(ByVal unCaracter As Char) As Boolean

        Return Equals(ACK, unCaracter)

    End Function

#End Region

#Region " Carácter BEL "

    Public Shared Function BEL() As Char

        Return Chr(7)

    End Function

    Public Shared Function IsBEL(ByVal unCaracter As Char) As Boolean

        Return Equals(BEL, unCaracter)

    End Function

#End Region

#Region " Carácter BS "

    ''' <summary>
    ''' Code 8, backspace; Back and IsBack below are alternative names that forward to this pair.
    ''' </summary>
    Public Shared Function BS() As Char

        Return Chr(8)

    End Function

    Public Shared Function Back() As Char

        ' Delegates to BS instead of repeating Chr(8), so BS stays the single place the value is
        ' defined.
        Return Constantes.BS()

    End Function

    Public Shared Function IsBS(ByVal unCaracter As Char) As Boolean

        Return Equals(BS, unCaracter)

    End Function

    Public Shared Function IsBack(ByVal unCaracter As Char) As Boolean

        ' Gives the same result as IsBS for every input.
        Return Constantes.IsBS(unCaracter)

    End Function

#End Region

#Region " Carácter HT "

    ''' <summary>
    ''' Code 9, horizontal tab; Tab and IsTab forward to this pair.
    ''' </summary>
    Public Shared Function HT() As Char

        Return Chr(9)

    End Function

    Public Shared Function IsHT(ByVal unCaracter As Char) As Boolean

        Return Equals(HT, unCaracter)

    End Function

    Public Shared Function Tab() As Char

        Return Constantes.HT

    End Function

    Public Shared Function IsTab(ByVal unCaracter As Char) As Boolean

        Return Constantes.IsHT(unCaracter)

    End Function

#End Region

#Region " Carácter LF "

    ''' <summary>
    ''' Code 10, line feed, the second character of the pair CrLf returns.
    ''' </summary>
    Public Shared Function LF() As Char

        Return Chr(10)

    End Function

    Public Shared Function IsLF(ByVal unCaracter As Char) As Boolean

        Return Equals(LF, unCaracter)

    End Function

#End Region

#Region " Carácter VT "

    Public Shared Function VT() As Char

        Return Chr(11)

    End Function

    Public Shared Function IsVT(ByVal unCaracter As Char) As Boolean

        Return Equals(VT, unCaracter)

    End Function

    ''' <summary>
    ''' Alias of VT; tests go through IsVT.
    ''' </summary>
    Public Shared Function VerticalTab() As Char

        Return Constantes.VT

    End Function

#End Region

#Region " Carácter FF "

    Public Shared Function FF() As Char

        Return Chr(12)

    End Function

    Public Shared Function IsFF(ByVal unCaracter As Char) As Boolean

        Return Equals(FF, unCaracter)

    End Function

    ''' <summary>
    ''' Alias of FF, code 12; tests go through IsFF.
    ''' </summary>
    Public Shared Function FormFeed() As Char

        Return Constantes.FF

    End Function

#End Region

#Region " Carácter CR "

    Public Shared Function CR() As Char

        Return Chr(13)

    End Function

    Public Shared Function IsCR(ByVal unCaracter As Char) As Boolean

        Return Equals(CR, unCaracter)

    End Function

    ''' <summary>
    ''' Returns a String, not a Char: CR then LF, two characters long, built from Chr directly
    ''' rather than from the CR and LF getters.
    ''' </summary>
    Public Shared Function CrLf() As String

        Return Chr(13) & Chr(10)

    End Function

#End Region

#Region " Pareja CrLf "

    Public Shared Function NewLine() As String

        ' Always the fixed two-character CR LF pair, whatever Environment.NewLine is on the
        ' running platform.
        Return Constantes.CrLf

    End Function

#End Region

#Region " Carácter SO "

    Public Shared Function SO() As Char

        Return Chr(14)

    End Function

    Public Shared Function IsSO(ByVal unCaracter As Char) As Boolean

        Return Equals(SO, unCaracter)

    End Function

#End Region

#Region " Carácter SI "

    Public Shared Function SI() As Char

        Return Chr(15)

    End Function

    Public Shared Function IsSI(ByVal unCaracter As Char) As Boolean

        Return Equals(SI, unCaracter)

    End Function

#End Region

#Region " Carácter DLE "

    Public Shared Function DLE() As Char

        Return Chr(16)

    End Function

    Public Shared Function IsDLE(ByVal unCaracter As Char) As Boolean

        Return Equals(DLE, unCaracter)

    End Function

#End Region

#Region " Carácter DC1 "

    Public Shared Function DC1() As Char

        Return Chr(17)

    End Function

    Public Shared Function IsDC1(ByVal unCaracter As Char) As Boolean

        Return Equals(DC1, unCaracter)

    End Function

#End Region

#Region " Carácter DC2 "

    Public Shared Function DC2() As Char

        Return Chr(18)

    End Function

    Public Shared Function IsDC2(ByVal unCaracter As Char) As Boolean

        Return Equals(DC2, unCaracter)

    End Function

#End Region

#Region " Carácter DC3 "

    Public Shared Function DC3() As Char

        Return Chr(19)

    End Function

    Public Shared Function IsDC3(ByVal unCaracter As Char) As Boolean

        Return Equals(DC3, unCaracter)

    End Function

#End Region

#Region " Carácter DC4 "

    Public Shared Function DC4() As Char

        Return Chr(20)

    End Function

    Public Shared Function IsDC4(ByVal unCaracter As Char) As Boolean

        Return Equals(DC4, unCaracter)

    End Function

#End Region

#Region " Carácter NAK "

    Public Shared Function NAK() As Char

        Return Chr(21)

    End Function

    Public Shared Function IsNAK(ByVal unCaracter As Char) As Boolean

        Return Equals(NAK, unCaracter)

    End Function

#End Region

#Region " Carácter SYN "

    Public Shared Function SYN() As Char

        Return Chr(22)

    End Function

    Public Shared Function IsSYN(ByVal unCaracter As Char) As Boolean

        Return Equals(SYN, unCaracter)

    End Function

#End Region

#Region " Carácter ETB "

    Public Shared Function ETB() As Char

        Return Chr(23)

    End Function

    Public Shared Function IsETB(ByVal unCaracter As Char) As Boolean

        Return Equals(ETB, unCaracter)

    End Function

#End Region

#Region " Carácter CAN "

    Public Shared Function CAN() As Char

        Return Chr(24)

    End Function

    Public Shared Function IsCAN(ByVal unCaracter As Char) As Boolean

        Return Equals(CAN, unCaracter)

    End Function

#End Region

#Region " Carácter EM "

    Public Shared Function EM() As Char

        Return Chr(25)

    End Function

    Public Shared Function IsEM(ByVal unCaracter As Char) As Boolean

        Return Equals(EM, unCaracter)

    End Function

#End Region

#Region " Carácter SUB "

    ''' <summary>
    ''' SUB is a Visual Basic keyword, so the name must be escaped with brackets here and at every
    ''' use, as IsSUB does.
    ''' </summary>
    Public Shared Function [SUB]() As Char

        Return Chr(26)

    End Function

    Public Shared Function IsSUB(ByVal unCaracter As Char) As Boolean

        Return Equals([SUB], unCaracter)

    End Function

#End Region

#Region " Carácter ESC "

    Public Shared Function ESC() As Char

        Return Chr(27)

    End Function

    Public Shared Function IsESC(ByVal unCaracter As Char) As Boolean

        Return Equals(ESC, unCaracter)

    End Function

#End Region

#Region " Carácter FS "

    Public Shared Function FS() As Char

        Return Chr(28)

    End Function

    Public Shared Function IsFS(ByVal unCaracter As Char) As Boolean

        Return Equals(FS, unCaracter)

    End Function

#End Region

#Region " Carácter GS "

    Public Shared Function GS() As Char

        Return Chr(29)

    End Function

    Public Shared Function IsGS(ByVal unCaracter As Char) As Boolean

        Return Equals(GS, unCaracter)

    End Function

#End Region

#Region " Carácter RS "

    Public Shared Function RS() As Char

        Return Chr(30)

    End Function

    Public Shared Function IsRS(ByVal unCaracter As Char) As Boolean

        Return Equals(RS, unCaracter)

    End Function

#End Region

#Region " Carácter US "

    Public Shared Function US() As Char

        Return Chr(31)

    End Function

    Public Shared Function IsUS(ByVal unCaracter As Char) As Boolean

        Return Equals(US, unCaracter)

    End Function

#End Region

#Region " Carácter DEL "

    Public Shared Function DEL() As Char

        ' Code 127 sits outside the 0 to 31 block, yet ASCII still counts it as a control
        ' character.
        Return Chr(127)

    End Function

    Public Shared Function IsDEL(ByVal unCaracter As Char) As Boolean

        Return Equals(DEL, unCaracter)

    End Function

#End Region

#End Region

#Region " Espacio en blanco "

    Public Shared Function UN_ESPACIO() As Char

        ' Built from a character literal, code 32, rather than from Chr.
        Return " "c

    End Function

#End Region

#Region " Comillas dobles "

    Public Shared Function Quote() As Char

        ' Code 34, the double quote; COMILLAS_DOBLES returns the same value on its own, while
        ' IsComillasDobles forwards to IsQuote.
        Return Chr(34)

    End Function

    Public Shared Function COMILLAS_DOBLES() As Char

        Return Chr(34)

    End Function

    Public Shared Function IsQuote(ByVal unCaracter As Char) As Boolean

        Return Equals(Quote, unCaracter)

    End Function

    Public Shared Function IsComillasDobles(ByVal unCaracter As Char) As Boolean

        Return Constantes.IsQuote(unCaracter)

    End Function

#End Region

#Region " Almohadilla "

    Public Shared Function ALMOADILLA() As Char

        ' Code 35, the number sign.
        Return Chr(35)

    End Function

#End Region

#Region " Comillas simples "

    Public Shared Function ComillasSimples() As Char

        ' Code 39, the apostrophe; IsComillasSimples compares against it.
        Return Chr(39)

    End Function

    Public Shared Function IsComillasSimples(ByVal unCaracter As Char) As Boolean

        Return Equals(ComillasSimples, unCaracter)

    End Function

#End Region

#Region " Guión "

    Public Shared Function GUION() As Char

        ' Code 45, the hyphen-minus; the getters that follow return 46 full stop, 58 colon, 61
        ' equals sign and 95 underscore.
        Return Chr(45)

    End Function

#End Region

#Region " PUNTO "

    Public Shared Function PUNTO() As Char

        Return Chr(46)

    End Function

#End Region

#Region " Dos puntos "

    Public Shared Function DOS_PUNTOS() As Char

        Return Chr(58)

    End Function

#End Region

#Region " Carácter Igual "

    Public Shared Function IGUAL() As Char

        Return Chr(61)

    End Function

#End Region

#Region " Carácter GUION_BAJO "

    Public Shared Function GUION_BAJO() As Char

        Return Chr(95)

    End Function

#End Region

End Class
