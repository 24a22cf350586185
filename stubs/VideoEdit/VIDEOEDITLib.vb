' Stand-in for the type library of the VideoEdit ActiveX control (COM, Windows only), which can't
' be had here: the effect names that ToonIt calls and the control's WMV 8 system profiles.
Namespace VIDEOEDITLib
    Public Enum MYEFFECT
        MYEFFECT_FILTER = 1
        MYEFFECT_KB = 2
        ' Save names the same two effects that Form1's preview adds.
        GF_POSTERIZE = MYEFFECT_FILTER
        GF_TOONIT = MYEFFECT_KB
    End Enum

    ''' <summary>
    ''' The control's own WMV 8 system profiles, each a name and the video bitrate it stands for.
    ''' </summary>
    Public Class WMVProfileList
        Private Shared ReadOnly Names() As String = {
            "WMV 8 for Dial-up Modems (56 Kbps)",
            "WMV 8 for Broadband (256 Kbps)",
            "WMV 8 for Broadband (768 Kbps)",
            "WMV 8 for Local Area Network (2 Mbps)"}
        Private Shared ReadOnly Bitrates() As Integer = {56000, 256000, 768000, 2000000}

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Length
            End Get
        End Property

        Public Function FindWMVProfileName(ByVal index As Integer) As String
            Return Names(index)
        End Function

        Friend Function Bitrate(ByVal index As Integer) As Integer
            Return Bitrates(index)
        End Function
    End Class
End Namespace
