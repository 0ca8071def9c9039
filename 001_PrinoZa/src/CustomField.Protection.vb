' Maps a field-name key to a small integer protection level for the CustomField user control, with
' a global flag able to override it. FeildProtected first checks gEditDSS and, when it is set,
' gives every name level 0. Otherwise a Select Case over fixed name lists returns 1, 2 or 3, and
' any unlisted name returns 0. The function reads no state on the control itself, so its result
' depends only on the name passed in and gEditDSS.
Imports System.Windows.Forms

Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns 0, 1, 2 or 3 and nothing else. Callers get the level by name alone, so a field
    ''' renamed elsewhere quietly drops to 0 unless its key is also changed here.
    ''' </summary>
    Public Function FeildProtected(ByVal Name As String) As Integer
        ' This check runs before the lookup, so while gEditDSS is True even the listed names come
        ' back as 0.
        If gEditDSS Then
            Return 0
        End If
        ' String cases follow the project's Option Compare setting, which is case-sensitive under
        ' the default Binary mode. A Nothing name compares as an empty string and so falls through
        ' to Case Else.
        Select Case Name
            ' Cases are tried in order and the first match wins. A key added to this list and to a
            ' later one therefore always yields 1.
            Case "f_c4f782901bf10",
                "f_c4f58ac347409",
                "f_c4f58b67f8629",
                "f_c4f58c79dc989",
                "f_c4f590e37f1e9",
                "f_c4f591195a3a9",
                "f_c4f591d3057a9",
                "f_c54567555b640",
                "f_c5456d54c35b0",
                "f_fe94518c0a1d9",
                "f_caf751c54a8b6",
                "f_cd031c87d1b7a",
                "f_fed2e0cde115c",
                "f_cd031d0e52d6d",
                "f_cd185af47c980",
                "f_fec55ef6929c7",
                "f_fec55eeba70a8",
                "f_fec55edd7fc97",
                "f_fec55ec5b1b04",
                "f_fe9447149871d",
                "f_fe944d9e6b131",
                "f_fe944f46b1af7",
                "f_c4f58e80c8589",
                "f_c4f58f8900f89",
                "f_c4f58fb876629",
                "f_cb03495ac9ecd",
                "f_fe945056fe432",
                "f_fe94565c0c21b",
                "f_fe94593ae7af4",
                "f_fe9459d65a70f",
                "f_caf75344a67ac",
                "f_fed2e0ed41c56",
                "f_fed2e0ffe48d3",
                "f_cd031b2241b85",
                "f_cd0321c46b2cd",
                "f_fee34de42808b",
                "f_fee35147866d0",
                "f_fee35b2b883d1",
                "f_fee35dd834609",
                "f_fee360ad299b0",
                "f_17bad0d612e7ba",
                "f_17bad0d612e70a",
                "f_fee3635a4d613",
                "f_fee3673810214",
                "f_fee36a7c1a0b2",
                "f_fee36d4de4adc",
                "f_fee36f50f45d6",
                "f_fee4529f0fd5d",
                "f_fee372718d7e6",
                "f_fee376424df9b",
                "f_fee3772cbb2c7",
                "f_fee377ccba8c3",
                "f_fee3795e9ed9a",
                "f_fee37d0af3117",
                "f_fee37f36ab108",
                "f_fee380bc13623",
                "f_fee3854b44a75",
                "f_fee3916fabbc0",
                "f_fee39571e483c",
                "f_fee397aaece8c",
                "f_fee398a7c24a7",
                "f_c55aefa8149a6",
                "f_c55af534e2306",
                "f_c55af8d3bb236",
                "f_c55b00488ece6",
                "f_c55b016343da6",
                "f_c55b0404373e6",
                "f_c4f7ef9720280",
                "f_c4f7f54882000",
                "f_10370961feae37",
                "f_10370993b479bd",
                "f_10371da0c61d43",
                "f_10371e01bbc916",
                "f_10371e37c176e5",
                "f_10371e4dcfd833",
                "f_10371e892c54d6",
                "f_10371ea96a2141",
                "f_10371eb2e63f4e",
                "f_103748c35385f9",
                "f_103748e8158be2",
                "f_1037498d410053",
                "f_10c97b1e5d2582",
                "f_10c97c677eb1dd",
                "f_10c97f4ef459a3",
                "f_10374a57a225bf",
                "f_c4f7f1e2555a0",
                "f_10c97f50b1c252"
                ' For example, "f_c4f782901bf10" gives 1 when gEditDSS is False and 0 when it is
                ' True.
                Return 1
            ' Moving a key between these lists changes only the number returned. Its position
            ' inside a list has no effect.
            Case "f_1194aa6ac2123c",
                "f_1193ecb22809d2",
                "f_1193edb3001d00",
                "f_1193edbe800133",
                "f_1193edc7e45fc2",
                "f_1193ee02614b2d",
                "f_1193ee19b03e16",
                "f_1193efa5f9289a",
                "f_1193f4a1e0aa3c",
                "f_1193f54e18279b",
                "f_1193f5fde8ce4f",
                "f_1194abdfc64935",
                "f_1194f2ff80f97a",
                "f_1194f3191d9208",
                "f_1194f32c5a2b79",
                "f_1194f33ece45b3",
                "f_1194f34d603605",
                "f_1194f36eb4e3f2",
                "f_1194f3a56e566d",
                "f_1194f46b13b1f2",
                "f_119a2ea954832a",
                "f_119a3ea4f6429f",
                "f_119b2bc0456103",
                "f_119b2bd187d74e",
                "f_119b2cb217db43",
                "f_119b2cd50c8915",
                "f_119b2cf530f82d",
                "f_119b2d166d962b",
                "f_119b2d3bdcd101",
                "f_119d730a08250d",
                "f_119d732166e804",
                "f_119fcaff4b504b",
                "f_119fcb16ffdaf2",
                "f_119fcb3c507b25",
                "f_119fcb4d1715ec",
                "f_119fcba832844e"
                Return 2
            ' This is the smallest group, and it is the only way to get level 3.
            Case "f_c55cce572fc26",
                "f_c55cd223c3406"
                Return 3
            ' Any name not spelled exactly as listed, such as a key with a typo or different
            ' letter case under Binary comparison, ends up here.
            Case Else
                ' Level 0 is also the value forced by gEditDSS, so callers cannot tell an unlisted
                ' field from an overridden one.
                Return 0
        End Select
    End Function
End Class
