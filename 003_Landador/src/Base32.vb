''' <summary>
''' Reversible text encoding of bytes with a random seed byte and a trailing checksum.
''' VALID_CHARS has 32 characters; the position of each is its 5-bit value.
''' </summary>
Friend Module Base32
    Private Const VALID_CHARS As String = "0AB1CD2EF3GH4JK5LM6NP7QR8TUV9WXY"

    '''<summary>
    '''Funzione per convertire una stringa in Bytes e poi in Base32.
    '''</summary>
    '''<param name="str">Stringa da codificare</param>
    '''<returns>Stringa codificata in Base 32</returns>
    Public Function StrToBase32(ByVal str As String) As String
        ' Handled here because StringToBytes returns Nothing for "", which BytesToBase32
        ' cannot take.
        If str = "" Then Return ""
        Return BytesToBase32(StringToBytes(str))
    End Function

    '''<summary>
    '''Funzione per convertire da Base32 a Bytes e poi in stringa
    '''</summary>
    '''<param name="Base32Str">Stringa da decodificare</param>
    '''<returns>Stringa decodificata da Base 32</returns>
    Public Function Base32ToStr(ByVal Base32Str As String) As String
        ' Any input rejected by Base32ToBytes decodes to "", since BytesToString maps Nothing
        ' to "".
        Return BytesToString(Base32ToBytes(Base32Str))
    End Function

    '''<summary>
    '''Funzione per convertire un array di Bytes in una stringa codificata in Base 32
    '''</summary>
    '''<param name="bytes">Array di Bytes da codificare in Base 32 in input</param>
    '''<returns>Stringa codificata in Base 32</returns>
    Public Function BytesToBase32(ByVal bytes As Byte()) As String
        Dim result As String = ""
        Dim tdstr As String = ""
        Dim ind As Integer
        Dim ind1 As Integer
        Dim somma As Integer
        Dim b() As Byte

        ' Buffer = seed byte + data + checksum, rounded up to a multiple of 5 bytes (10 hex
        ' digits, 8 output chars). E.g. 8 data bytes give 10; 10 data bytes give 12, rounded
        ' to 15.
        If (bytes.Length + 2) Mod 5 <> 0 Then
            'Alloca 1 byte per il random ed 1 per il checksum in piu'
            'verificando che sia un multiplo di 5
            ReDim b(((bytes.Length + 2) \ 5 + 1) * 5 - 1)
        Else
            ReDim b(bytes.Length + 2 - 1)
        End If

        'Crea un numero random fra 0 e 255
        Call Randomize()
        ' Seed 0 to 255, so the same input encodes differently on each call.
        b(0) = 255 * Rnd()

        'Codifica il messaggio in base al numero random generato
        For ind = 1 To bytes.Length
            ' Each byte is chained onto the previous encoded byte: seed 10, data 5 and 250
            ' give 15 and (15 + 250) Mod 256 = 9.
            b(ind) = (CInt(bytes(ind - 1)) + b(ind - 1)) Mod 256
        Next

        'Aggiunge un piccolo offuscamento In modo che il messaggio sia illeggibile
        'in caso venga spezzato in piccole porzioni
        For ind = bytes.Length + 1 To b.Length - 2
            ' Padding repeats the last chained byte, so it decodes to zero bytes that
            ' Base32ToBytes returns at the end.
            b(ind) = b(ind - 1)
        Next

        'Aggiunge il checksum
        For ind = 0 To b.Length - 2
            somma = somma + b(ind)
        Next
        ' Checksum = sum of all other bytes Mod 256; the decoder rejects input whose last byte
        ' differs.
        b(b.Length - 1) = (somma Mod 256)

        'Lo converte in una stringa Hex con gli eventuali zero iniziali
        For ind = 0 To b.Length - 1
            result &= Hex(b(ind)).PadLeft(2, "0")
        Next

        'Lo converte in base 32
        For ind = 0 To (result.Length \ 5 - 1)
            'Each char in base32 represents 5 bits hence every hex that represents 20 bits can be grouped in a single char
            '(every char is 4 bytes). Let's take every char as an integer
            'Let's first take every group of 5 hex and convert to integer
            somma = "&H" & Mid(result, 1 + ind * 5, 5)

            'Then let's take every 5 bits from right and look them up in the table
            For ind1 = 1 To 4
                ' Five hex digits = 20 bits = four 5-bit characters, least significant first:
                ' "00021" = 33 gives table positions 1, 1, 0, 0.
                tdstr &= VALID_CHARS.Chars(somma Mod 32)
                somma = somma \ 32
            Next
        Next

        Return tdstr
    End Function

    '''<summary>
    '''Funzione convertire un codice in Base32 in un array di bytes
    '''</summary>
    '''<param name="Base32Str">Stringa in Base32</param>
    '''<returns>Decodifica in Byte del codice in Base 32</returns>
    Public Function Base32ToBytes(ByVal Base32Str As String) As Byte()
        Dim ind As Integer
        Dim ind1 As Integer
        Dim somma As Integer
        Dim out As Integer
        Dim hexStr As String = ""

        Try
            'La lunghezza di un codice in Base32 deve essere un multiplo di 8
            If (Base32Str.Length Mod 8) <> 0 Then Return Nothing

            'Ogni carattere Base32 contiene cinque bits che possono essere facilmente rappresentati da Hex su 20 bit;
            'pertanto, ogni gruppo di 4 caratteri Base32 verrà codificato come uno Hex da 20 bit, che può essere
            'applicato facilmente ad un numero potenza di 2
            For ind = 0 To Base32Str.Length \ 4 - 1
                somma = 0
                For ind1 = 0 To 3
                    ' indice returns position + 1, so 0 marks a character outside the table
                    ' and rejects the whole input.
                    out = indice(Base32Str.Chars(ind * 4 + ind1))
                    If out <> 0 Then
                        ' Rebuilds the 20-bit value, first character least significant,
                        ' mirroring the encoder.
                        somma = somma + (out - 1) * CInt(32 ^ ind1)
                    Else
                        Return Nothing
                    End If
                Next
                ' Four characters give 5 hex digits, so 8 characters give 10 digits = 5 bytes;
                ' hence the length must be a multiple of 8.
                hexStr &= Hex(somma).PadLeft(5, "0")
            Next

            Dim msg(hexStr.Length \ 2 - 1) As Byte
            For ind = 0 To CInt(hexStr.Length / 2) - 1
                msg(ind) = "&H" & Mid(hexStr, ind * 2 + 1, 2)
            Next

            'Calcola il checksum
            somma = 0
            For ind = 0 To msg.Length - 2
                somma = somma + msg(ind)
            Next
            ' Wrong length, unknown character, checksum mismatch or any exception all return
            ' Nothing.
            If msg(msg.Length - 1) = (somma Mod 256) Then
                ' Drops the seed and the checksum: msg.Length - 2 bytes, including zeros from
                ' padding.
                Dim result(msg.Length - 3) As Byte
                For ind = 0 To msg.Length - 3
                    ' Adding 256 keeps the difference non-negative before Mod: 9 - 15 + 256 =
                    ' 250.
                    result(ind) = (CInt(msg(ind + 1)) - msg(ind) + 256) Mod 256
                Next
                Return result
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '''<summary>
    '''Funzione per togliere il carattere "-" come separatore dalla stringa in Base32
    '''</summary>
    '''<param name="str">Stringa in input</param>
    '''<returns>Stringa di 25 caratteri senza separatore</returns>
    '''<remarks>Il carattere "-" viene utilizzato come separatore a solo scopo estetico nel caso in cui si voglia
    '''stampare la stringa. Non fanno parte della codifica in Base32</remarks>
    Public Function TogliSeparatore(ByVal str As String) As String
        If str Is Nothing Then
            Return Nothing
        ElseIf str = "" Then
            Return ""
        End If

        'la lunghezza deve essere multipla di 5 incluso il separatore
        If (str.Length + 1) Mod 5 = 0 Then
            'Calcola la lunghezza della stringa risultante
            Dim l As Integer = ((str.Length + 1) \ 5) * 4

            Dim sp As String = String.Join("", str.Split("-"))
            If sp.Length = l Then
                Return sp
            End If
        End If

        Return ""
    End Function

    '''<summary>
    '''Funzione per inserire il carattere "-" come separatore nella stringa in Base32
    '''</summary>
    '''<param name="str">Stringa in input, solo in Base32</param>
    '''<returns>Stringa con un trattino ("-") fra ogni gruppo di 4 caratteri
    '''e con ugual numero di caratteri della stringa in input</returns>
    '''<remarks>Il carattere "-" viene utilizzato come separatore a solo scopo estetico nel caso in cui si voglia
    '''stampare la stringa. Non fanno parte della codifica in Base32</remarks>
    Public Function InserisciSeparatore(ByVal str As String) As String
        Dim result As String = ""
        Dim ind As Integer

        If str Is Nothing Then
            Return Nothing
        ElseIf str = "" Then
            Return ""
        End If

        ' Lengths that are not a multiple of 4 return "".
        If str.Length Mod 4 = 0 Then
            'Inserisce separatore ogni 4 caratteri
            For ind = 0 To str.Length \ 4 - 1
                If ind <> 0 Then result &= "-"
                result &= Mid(str, ind * 4 + 1, 4)
            Next
            Return result
        End If

        Return ""
    End Function

    '''<summary>
    '''Funzione di utilità per convertire un carattere Base32 valido in un indice numerico in modo da poterlo
    '''usare come esponente di una base (numero non potenza di 2) per convertirlo correttamente
    '''</summary>
    '''<param name="c">Carattere da convertire in indice</param>
    '''<returns>Indice corrispondente al carattere in input. 0 se non valido</returns>
    '''<remarks>Al carattere viene aggiunto 1. Pertanto, lo zero indica un carattere non valido</remarks>
    Private Function indice(ByVal c As Char) As Integer
        For ind As Integer = 0 To VALID_CHARS.Length - 1
            If VALID_CHARS(ind) = c Then
                Return ind + 1
            End If
        Next
        Return 0
    End Function

    '''<summary>
    '''Restituisce una stringa composta dai Bytes passati come parametro
    '''</summary>
    '''<param name="bytes">Array di bytes in input</param>
    '''<returns>Stringa ottenuta dalla concatenazione dei bytes</returns>
    Public Function BytesToString(ByVal bytes() As Byte) As String
        Dim str As String = ""

        If bytes Is Nothing Then
            Return ""
        End If
        For ind As Integer = 0 To bytes.Length - 1
            ' One character per byte; pairs with StringToBytes.
            str &= Chr(bytes(ind))
        Next
        Return str
    End Function

    '''<summary>
    '''Restituisce un array di Bytes composto dai caratteri presenti nella stringa passata come parametro
    '''</summary>
    '''<param name="str">Stringa in input</param>
    '''<returns>Array di bytes ottenuto dalla decodifica dei carattecri della stringa</returns>
    Public Function StringToBytes(ByVal str As String) As Byte()
        ' An empty string gives Nothing, not an empty array.
        If str = "" Then Return Nothing

        Dim bytes(str.Length - 1) As Byte
        For ind As Integer = 0 To str.Length - 1
            bytes(ind) = Asc(str(ind))
        Next
        Return bytes
    End Function

End Module
