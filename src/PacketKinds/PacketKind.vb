' Names single-byte packet kind codes 0 through 14 and 247 through 254; the Byte base lets a byte
' read from a packet convert straight to a member.
Namespace PacketKinds

#Region "Enumeration"

Enum PacketKind As Byte
    Code0 = 0
    Code1 = 1
    Code2 = 2
    Code3 = 3
    Code4 = 4
    Code5 = 5
    Code6 = 6
    Code7 = 7
    Code8 = 8
    Code9 = 9
    Code10 = 10
    Code11 = 11
    Code12 = 12
    Code13 = 13
    Code14 = 14
    Code247 = 247
    Code248 = 248
    Code249 = 249
    Code250 = 250
    Code251 = 251
    Code252 = 252
    Code253 = 253
    Code254 = 254
End Enum


#End Region

End Namespace
