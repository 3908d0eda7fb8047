Option Strict Off
Option Explicit On
' The settings cipher of the manager, shared as source with the web suite (its login decodes
' the values that the manager writes).
Module mdlCrypt

    Public Function gf_crypt(ByVal Action As String, ByVal Key As String, ByVal Src As String, Optional ByVal doReverseCheck As Boolean = True) As Object

        Dim KeyPos As Short, KeyLen As Short, Result As String, Dest As Short, Mask As Short, Index As Short, Index2 As Short
        Dim DoTest As String


        Result = String.Empty
        DoTest = Src
        KeyLen = Key.Length




        If Action = "E" Then
            Randomize()
            Mask = Rnd() * 10000 Mod 255 + 1
            Result = Hex$(Mask)

            For Index = 1 To Len(Src)
                'add Mask to character value of encrypted character.
                'Character values range from 0 to 255
                Dest = (Asc(Mid(Src, Index, 1)) + Mask) Mod 255

                'increment KeyPosition pointer and reset it if past the key length
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                'XOR Character value with character value of next key character

                Dest = Dest Xor Asc(Mid(Key, KeyPos, 1))

                'convert back to HEX
                Result = Result & Hex$(Dest)

                'old Character value becomes new Mask
                Mask = Dest

            Next Index
        Else
            Mask = Val("&H" & Left(Src, 2))
            For Index = 3 To Len(Src) Step 2
                Dest = Val("&H" & Trim(Mid(Src, Index, 2)))

                'increment KeyPosition pointer and reset it if past the key length
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                'XOR Character value with character value of next key character
                Index2 = Dest Xor Asc(Mid(Key, KeyPos, 1))

                'subtract previous character value from new character value
                'to get character value of decrypted character
                If Index2 <= Mask Then
                    Index2 = 255 + Index2 - Mask
                Else
                    Index2 = Index2 - Mask
                End If
                'convert character value to ASCII character
                Result = Result & Chr(Index2)
                'old character value becomes new Mask
                Mask = Dest
            Next Index
        End If

        Return Result

    End Function
    Public Function DoEncrypt(ByVal StringPassed As String) As String

        Dim TempString As String
        Dim DecryptedString As String
        Dim ndx As Integer
        If StringPassed Is Nothing Then StringPassed = ""

        TempString = ""
        DecryptedString = ""

        For ndx = 0 To 100 ' Taken out loop so that it wont take infinite time in case of errors.
            TempString = gf_crypt("E", "BRINOMEX", StringPassed, True)
            TempString = TempString.Replace(vbNullChar, "")

            DecryptedString = gf_crypt("D", "BRINOMEX", TempString, True)
            DecryptedString = DecryptedString.Replace(vbNullChar, "")

            If DecryptedString = StringPassed Then
                DoEncrypt = TempString
                Exit For
            End If
        Next

        DoEncrypt = TempString

    End Function
    Public Function DoDecrypt(ByVal StringPassed As String) As String
        Dim TempString As String
        Dim EncryptedString As String
        Dim ndx As Integer

        If StringPassed Is Nothing Then StringPassed = ""


        TempString = ""
        EncryptedString = ""
        For ndx = 0 To 100
            TempString = gf_crypt("D", "BRINOMEX", StringPassed, True)
            TempString = TempString.Replace(vbNullChar, "")

            EncryptedString = gf_crypt("E", "BRINOMEX", TempString, True)
            EncryptedString = EncryptedString.Replace(vbNullChar, "")

            If TempString = gf_crypt("D", "BRINOMEX", EncryptedString, True) Then
                DoDecrypt = TempString
                Exit For
            End If
        Next

        DoDecrypt = TempString

    End Function
End Module
