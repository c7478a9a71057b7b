''' <summary>
''' Shared fields are set in declaration order when the class is first used. Each decoded field must
''' stay after the encoded field it reads, or DecodeValue gets Nothing and the type initializer
''' throws TypeInitializationException. Several encoded entries are identical and so decode to
''' identical values.
''' </summary>
Public Class StringTable
    ''' <summary>
    ''' Each encoded entry is a list of space-separated integer triples, and DecodeValue turns every
    ''' triple into one character, so the decoded length equals the triple count; EncodedText001
    ''' holds six numbers and decodes to two characters. These fields are public, shared and
    ''' writable, and each decoded field is computed once during type initialization, so assigning a
    ''' new encoded text later does not update its decoded partner.
    ''' </summary>
    Public Shared EncodedText001 As String = "53 3 47 24 4 36"
    ''' <summary>
    ''' From here on, each odd-numbered field holds encoded text and the even-numbered field after
    ''' it holds the decoded form; near the end, CipherKeySource and CipherSaltSource take the place
    ''' of two decoded fields.
    ''' </summary>
    Public Shared EncodedText002 As String = DecodeValue(EncodedText001)
    Public Shared EncodedText003 As String = "53 3 47 49 5 64"
    Public Shared EncodedText004 As String = DecodeValue(EncodedText003)
    Public Shared EncodedText005 As String = "53 3 47 57 5 72"
    Public Shared EncodedText006 As String = DecodeValue(EncodedText005)
    Public Shared EncodedText007 As String = "38 2 44 77 3 71"
    Public Shared EncodedText008 As String = DecodeValue(EncodedText007)
    Public Shared EncodedText009 As String = "67 3 61 85 5 100"
    Public Shared EncodedText010 As String = DecodeValue(EncodedText009)
    ''' <summary>
    ''' This entry recurs unchanged as EncodedText021, 025, 087 and 095, and it is also the first
    ''' four triples of EncodedText035, so its decoded value is the start of EncodedText036.
    ''' </summary>
    Public Shared EncodedText011 As String = "34 2 40 65 3 59 42 4 54 69 5 84"
    Public Shared EncodedText012 As String = DecodeValue(EncodedText011)
    ''' <summary>
    ''' This entry is repeated verbatim in EncodedText027, 031, 037, 043, 047, 061, 091, 115 and
    ''' 119. Its first eight triples are the whole of EncodedText089, so EncodedText090 is a prefix
    ''' of EncodedText014; this holds because each triple decodes on its own, independent of its
    ''' neighbours.
    ''' </summary>
    Public Shared EncodedText013 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText014 As String = DecodeValue(EncodedText013)
    ''' <summary>
    ''' EncodedText015 recurs as 029, 039, 049, 079 and 109, EncodedText019 as 033, 085 and 113, and
    ''' this entry as 045, 083 and 111. All three share their first triple, so their decoded values
    ''' share their first character.
    ''' </summary>
    Public Shared EncodedText015 As String = "42 2 48 67 3 61"
    Public Shared EncodedText016 As String = DecodeValue(EncodedText015)
    ''' <summary>
    ''' This entry recurs as EncodedText081 and 093, and EncodedText051 is its first eight triples.
    ''' It is also the first eight triples of EncodedText041, so EncodedText052 is a prefix of
    ''' EncodedText018, 042, 082 and 094.
    ''' </summary>
    Public Shared EncodedText017 As String = "38 2 44 79 3 73 67 5 82 65 1 63 42 2 48 73 3 67 79 5 94 39 2 45 24 4 36"
    Public Shared EncodedText018 As String = DecodeValue(EncodedText017)
    Public Shared EncodedText019 As String = "42 2 48 38 4 50"
    Public Shared EncodedText020 As String = DecodeValue(EncodedText019)
    Public Shared EncodedText021 As String = "34 2 40 65 3 59 42 4 54 69 5 84"
    Public Shared EncodedText022 As String = DecodeValue(EncodedText021)
    Public Shared EncodedText023 As String = "42 2 48 43 4 55"
    Public Shared EncodedText024 As String = DecodeValue(EncodedText023)
    Public Shared EncodedText025 As String = "34 2 40 65 3 59 42 4 54 69 5 84"
    Public Shared EncodedText026 As String = DecodeValue(EncodedText025)
    Public Shared EncodedText027 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText028 As String = DecodeValue(EncodedText027)
    Public Shared EncodedText029 As String = "42 2 48 67 3 61"
    Public Shared EncodedText030 As String = DecodeValue(EncodedText029)
    Public Shared EncodedText031 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText032 As String = DecodeValue(EncodedText031)
    Public Shared EncodedText033 As String = "42 2 48 38 4 50"
    Public Shared EncodedText034 As String = DecodeValue(EncodedText033)
    Public Shared EncodedText035 As String = "34 2 40 65 3 59 42 4 54 69 5 84 49 1 47 25 2 31 47 3 41 49 5 64 47 1 45 25 2 31 24 4 36 49 5 64 49 1 47 16 2 22"
    Public Shared EncodedText036 As String = DecodeValue(EncodedText035)
    Public Shared EncodedText037 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText038 As String = DecodeValue(EncodedText037)
    Public Shared EncodedText039 As String = "42 2 48 67 3 61"
    Public Shared EncodedText040 As String = DecodeValue(EncodedText039)
    Public Shared EncodedText041 As String = "38 2 44 79 3 73 67 5 82 65 1 63 42 2 48 73 3 67 79 5 94 39 2 45 49 3 43 27 4 39"
    Public Shared EncodedText042 As String = DecodeValue(EncodedText041)
    Public Shared EncodedText043 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText044 As String = DecodeValue(EncodedText043)
    Public Shared EncodedText045 As String = "42 2 48 43 4 55"
    Public Shared EncodedText046 As String = DecodeValue(EncodedText045)
    Public Shared EncodedText047 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText048 As String = DecodeValue(EncodedText047)
    Public Shared EncodedText049 As String = "42 2 48 67 3 61"
    Public Shared EncodedText050 As String = DecodeValue(EncodedText049)
    Public Shared EncodedText051 As String = "38 2 44 79 3 73 67 5 82 65 1 63 42 2 48 73 3 67 79 5 94 39 2 45"
    Public Shared EncodedText052 As String = DecodeValue(EncodedText051)
    Public Shared EncodedText053 As String = "83 3 77 79 5 94 35 2 41 42 4 54 87 5 102 65 1 63 41 2 47 69 3 63"
    Public Shared EncodedText054 As String = DecodeValue(EncodedText053)
    Public Shared EncodedText055 As String = "44 2 50 56 4 68 111 5 126 55 2 61 101 3 95 55 4 67 58 6 76"
    Public Shared EncodedText056 As String = DecodeValue(EncodedText055)
    ''' <summary>
    ''' This entry is the first eight triples of EncodedText067 and 097, so EncodedText058 is a
    ''' prefix of their decoded values.
    ''' </summary>
    Public Shared EncodedText057 As String = "44 2 50 109 3 103 54 4 66 83 5 98 56 2 62 54 4 66 105 5 120 58 2 64"
    Public Shared EncodedText058 As String = DecodeValue(EncodedText057)
    Public Shared EncodedText059 As String = "75 3 69 101 5 116 121 1 119"
    Public Shared EncodedText060 As String = DecodeValue(EncodedText059)
    Public Shared EncodedText061 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText062 As String = DecodeValue(EncodedText061)
    Public Shared EncodedText063 As String = "30 2 36 63 3 57 60 4 72 109 5 124 54 2 60"
    Public Shared EncodedText064 As String = DecodeValue(EncodedText063)
    Public Shared EncodedText065 As String = "13 3 7 5 4 17"
    Public Shared EncodedText066 As String = DecodeValue(EncodedText065)
    ''' <summary>
    ''' The run from EncodedText067 through 077 is repeated triple for triple as 097 through 107, so
    ''' each decoded field in the first run equals its counterpart in the second.
    ''' </summary>
    Public Shared EncodedText067 As String = "44 2 50 109 3 103 54 4 66 83 5 98 56 2 62 54 4 66 105 5 120 58 2 64 67 3 61 111 5 126 55 2 61 51 4 63 105 5 120 103 1 101"
    Public Shared EncodedText068 As String = DecodeValue(EncodedText067)
    Public Shared EncodedText069 As String = "105 3 103 55 4 67 99 5 114 54 2 60 117 3 111 50 4 62 101 5 116 51 2 57 105 3 103 54 4 66 101 5 116"
    Public Shared EncodedText070 As String = DecodeValue(EncodedText069)
    Public Shared EncodedText071 As String = "97 3 91 56 4 68 56 6 74 101 1 101 55 2 61 50 4 62 51 6 69 105 1 103 54 2 60 101 3 95"
    Public Shared EncodedText072 As String = DecodeValue(EncodedText071)
    Public Shared EncodedText073 As String = "111 3 105 117 5 132 58 2 64 56 4 68 117 5 132 58 2 64 51 4 63 105 5 120 54 2 60 101 3 95"
    Public Shared EncodedText074 As String = DecodeValue(EncodedText073)
    Public Shared EncodedText075 As String = "60 2 66 109 3 103 54 4 66 51 6 69 105 1 103 54 2 60 101 3 95"
    Public Shared EncodedText076 As String = DecodeValue(EncodedText075)
    Public Shared EncodedText077 As String = "60 2 66 109 3 103 54 4 66 115 5 130 56 2 62 54 4 66 105 5 120 58 2 64 51 4 63 105 5 120 54 2 60 101 3 95"
    Public Shared EncodedText078 As String = DecodeValue(EncodedText077)
    Public Shared EncodedText079 As String = "42 2 48 67 3 61"
    Public Shared EncodedText080 As String = DecodeValue(EncodedText079)
    Public Shared EncodedText081 As String = "38 2 44 79 3 73 67 5 82 65 1 63 42 2 48 73 3 67 79 5 94 39 2 45 24 4 36"
    Public Shared EncodedText082 As String = DecodeValue(EncodedText081)
    Public Shared EncodedText083 As String = "42 2 48 43 4 55"
    Public Shared EncodedText084 As String = DecodeValue(EncodedText083)
    Public Shared EncodedText085 As String = "42 2 48 38 4 50"
    Public Shared EncodedText086 As String = DecodeValue(EncodedText085)
    Public Shared EncodedText087 As String = "34 2 40 65 3 59 42 4 54 69 5 84"
    Public Shared EncodedText088 As String = DecodeValue(EncodedText087)
    Public Shared EncodedText089 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76"
    Public Shared EncodedText090 As String = DecodeValue(EncodedText089)
    Public Shared EncodedText091 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText092 As String = DecodeValue(EncodedText091)
    Public Shared EncodedText093 As String = "38 2 44 79 3 73 67 5 82 65 1 63 42 2 48 73 3 67 79 5 94 39 2 45 24 4 36"
    Public Shared EncodedText094 As String = DecodeValue(EncodedText093)
    Public Shared EncodedText095 As String = "34 2 40 65 3 59 42 4 54 69 5 84"
    Public Shared EncodedText096 As String = DecodeValue(EncodedText095)
    Public Shared EncodedText097 As String = "44 2 50 109 3 103 54 4 66 83 5 98 56 2 62 54 4 66 105 5 120 58 2 64 67 3 61 111 5 126 55 2 61 51 4 63 105 5 120 103 1 101"
    Public Shared EncodedText098 As String = DecodeValue(EncodedText097)
    Public Shared EncodedText099 As String = "105 3 103 55 4 67 99 5 114 54 2 60 117 3 111 50 4 62 101 5 116 51 2 57 105 3 103 54 4 66 101 5 116"
    Public Shared EncodedText100 As String = DecodeValue(EncodedText099)
    Public Shared EncodedText101 As String = "97 3 91 56 4 68 56 6 74 101 1 101 55 2 61 50 4 62 51 6 69 105 1 103 54 2 60 101 3 95"
    Public Shared EncodedText102 As String = DecodeValue(EncodedText101)
    Public Shared EncodedText103 As String = "111 3 105 117 5 132 58 2 64 56 4 68 117 5 132 58 2 64 51 4 63 105 5 120 54 2 60 101 3 95"
    Public Shared EncodedText104 As String = DecodeValue(EncodedText103)
    Public Shared EncodedText105 As String = "60 2 66 109 3 103 54 4 66 51 6 69 105 1 103 54 2 60 101 3 95"
    Public Shared EncodedText106 As String = DecodeValue(EncodedText105)
    Public Shared EncodedText107 As String = "60 2 66 109 3 103 54 4 66 115 5 130 56 2 62 54 4 66 105 5 120 58 2 64 51 4 63 105 5 120 54 2 60 101 3 95"
    Public Shared EncodedText108 As String = DecodeValue(EncodedText107)
    Public Shared EncodedText109 As String = "42 2 48 67 3 61"
    Public Shared EncodedText110 As String = DecodeValue(EncodedText109)
    Public Shared EncodedText111 As String = "42 2 48 43 4 55"
    Public Shared EncodedText112 As String = DecodeValue(EncodedText111)
    Public Shared EncodedText113 As String = "42 2 48 38 4 50"
    Public Shared EncodedText114 As String = DecodeValue(EncodedText113)
    Public Shared EncodedText115 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText116 As String = DecodeValue(EncodedText115)
    ''' <summary>
    ''' This entry recurs as EncodedText121, and its last two triples form EncodedText123, so
    ''' EncodedText124 is the tail of EncodedText118 and EncodedText122.
    ''' </summary>
    Public Shared EncodedText117 As String = "47 3 41 47 5 62 41 2 47 79 3 73"
    Public Shared EncodedText118 As String = DecodeValue(EncodedText117)
    Public Shared EncodedText119 As String = "46 2 52 44 4 56 56 6 74 111 1 109 55 2 61 101 3 95 55 4 67 58 6 76 46 2 52 44 4 56 109 5 124 54 2 60 83 3 77 56 4 68 54 6 72 105 1 103 58 2 64 87 3 81 105 5 120 61 2 67 97 3 91 57 4 69 50 6 68 23 2 29 99 3 93 51 4 63 103 5 118"
    Public Shared EncodedText120 As String = DecodeValue(EncodedText119)
    Public Shared EncodedText121 As String = "47 3 41 47 5 62 41 2 47 79 3 73"
    Public Shared EncodedText122 As String = DecodeValue(EncodedText121)
    Public Shared EncodedText123 As String = "41 2 47 79 3 73"
    Public Shared EncodedText124 As String = DecodeValue(EncodedText123)
    Public Shared EncodedText125 As String = "59 2 65 101 3 95 57 4 69 115 5 130 105 1 103 111 3 105 55 4 67"
    Public Shared EncodedText126 As String = DecodeValue(EncodedText125)
    ''' <summary>
    ''' This entry is decoded during type initialization like the others and must stay declared
    ''' above CipherKeySource. The key text passes through DecodeValue, and its Chr branch depends
    ''' on the ANSI code page, so a machine with a different code page can derive a different key.
    ''' </summary>
    Public Shared EncodedText127 As String = "34 2 40 67 3 61 34 4 46 43 6 61 45 2 51 73 3 67 67 5 82 101 1 101 45 2 51 36 4 48 73 5 88 49 2 55 101 3 95 67 5 82 36 2 42 36 4 48 34 6 52 44 2 50 36 4 48 67 5 82 34 2 40 44 4 56 71 5 86 36 2 42 34 4 46 43 6 61 44 2 50 67 3 61 71 5 86 36 2 42 34 4 46 99 5 114 43 2 49 67 3 61"
    ''' <summary>
    ''' The cipher key source and salt are read only through Codec.DecryptFromBase64. Changing
    ''' either encoded text changes the derived key and IV, and existing ciphertext will no longer
    ''' decrypt.
    ''' </summary>
    Public Shared CipherKeySource As String = DecodeValue(EncodedText127)
    ''' <summary>
    ''' No field is named EncodedText128; CipherKeySource takes that position. This entry feeds
    ''' CipherSaltSource on the next line, so the two lines must keep this order.
    ''' </summary>
    Public Shared EncodedText129 As String = "28 2 34 117 3 111 51 4 63 28 6 46 26 2 32 117 3 111 121 5 136 107 1 105"
    Public Shared CipherSaltSource As String = DecodeValue(EncodedText129)

    ''' <summary>
    ''' Input is space-separated integers read in groups of three. The count must be a multiple of
    ''' three, or reading parts(i + 2) throws IndexOutOfRangeException; an empty string fails this
    ''' way too. Each group adds one character. The first number, times the parity factor of the
    ''' second, gives the character code. The third number only picks the branch.
    ''' </summary>
    Public Shared Function DecodeValue(ByVal value As String) As String
        ' The loop variable steps by three, so it always indexes the first number of a group, and
        ' i + 1 and i + 2 are the other two.
        Dim i As Integer
        Dim factor As Double
        ' The result starts empty and grows by one character per group through &=. Each append
        ' builds a new string.
        Dim result As String = String.Empty
        ' Only CInt(factor) is read below, and that is 3, so the fractional part has no effect on
        ' the output.
        factor = 3.1415
        Dim parts As String()
        ' Splitting on a single space means two adjacent spaces, or a leading or trailing space,
        ' produce an empty part, and CInt("") then throws InvalidCastException, as does any
        ' non-numeric token. A Nothing argument fails here with NullReferenceException.
        parts = value.Split(" "c)
        ' Cancelling the Year and Month terms, the branch test becomes third / 3 = 33, up to
        ' rounding, so the ChrW branch is taken only when the third number is 99. For example, a
        ' group "40 2 7" takes the Chr branch and yields code 40 * 2 = 80, while "40 3 7" yields
        ' code 40.
        For i = 0 To parts.GetUpperBound(0) Step 3
            ' CInt(3.1415) is 3. Year and Month are multiplied and divided back out, so the branch
            ' depends on the third number alone, apart from floating-point rounding.
            If CInt(parts(i + 2)) / CInt(factor) / Year(Now) * Year(Now) = 11.0 * CInt(factor) * Month(Now) / Month(Now) Then
                ' This branch adds 255 before applying the parity factor and uses ChrW, so it can
                ' produce codes beyond the single-byte range.
                result &= ChrW(CInt(CDbl(parts(i)) + 255) * GetParityFactor(CInt(parts(i + 1))))
            Else
                ' Chr maps through the current ANSI code page, so the same number can decode
                ' differently on machines with different code pages.
                result &= Chr(CInt(parts(i)) * GetParityFactor(CInt(parts(i + 1))))
            End If
        Next
        ' The returned string has exactly one character per group, in input order, with no
        ' trimming or further checks.
        Return result
    End Function

    ''' <summary>
    ''' Even values give 2 and odd values give 1. For example, 4 gives 2 and 3 gives 1.
    ''' </summary>
    Public Shared Function GetParityFactor(ByVal value As Integer) As Integer
        ' value / 2 is floating-point division, and CInt rounds halves to even, so an odd value
        ' leaves a .5 fraction that the comparison catches. For example, 5 / 2 = 2.5, CInt gives
        ' 2, the values differ, and the factor is 1. Zero counts as even and gives 2; -3 gives
        ' -1.5 against -2, so 1. IIf evaluates both constant arguments and returns Object, which
        ' CInt converts back to Integer.
        Dim factor As Integer = CInt(IIf(value / 2 = CInt(value / 2), 2, 1))
        Return factor
    End Function
End Class
