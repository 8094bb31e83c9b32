''' <summary>
''' Builds a lookup table of audio codecs, each row pairing a numeric code with a display name, a
''' media kind and a root format family. The constructor fills every slot of the instance array, so
''' the table is usable only after New runs, and each instance holds its own copy. Rows are stored
''' in ascending code order. Some names repeat under different codes (ALAW, ADPCM and AAC each
''' appear twice), so a name does not identify a single code.
''' </summary>
Public Class codecDetails

    ''' <summary>
    ''' Media kinds; the table stores these as plain Integers in mondec.codecType rather than as
    ''' this enum, and every row uses 1 (audio).
    ''' </summary>
    Public Enum codecType
        audio = 1
        video = 2
    End Enum

    ''' <summary>
    ''' One table row. ROOTTYPE groups codecs into a coarse family: WAV, MPEG, MP3, AC3, AAC, WMA,
    ''' OGG, AMR or FLAC.
    ''' </summary>
    Public Structure mondec
        Dim code As Long
        Dim Name As String
        ''' <summary>
        ''' Holds codecDetails.codecType values as an Integer; 2 would mean video, though no row
        ''' uses it.
        ''' </summary>
        Dim codecType As Integer
        Dim ROOTTYPE As String
    End Structure
    ''' <summary>
    ''' In VB the bound 32 is the upper index, giving 33 rows (0 to 32), all of which the
    ''' constructor fills; adding a row needs this bound raised. Despite the name, the array is per
    ''' instance, not Shared.
    ''' </summary>
    Public staticCodecTab(32) As mondec

    ''' <summary>
    ''' Rows are assigned in ascending code order, so a search by name that stops at its first match
    ''' returns the lower code, e.g. &amp;H2 rather than &amp;H103 for ADPCM.
    ''' </summary>
    Public Sub New()
        staticCodecTab(0).code = &H1
        staticCodecTab(0).Name = "PCM"
        staticCodecTab(0).codecType = 1
        staticCodecTab(0).ROOTTYPE = "WAV"

        staticCodecTab(1).code = &H2
        staticCodecTab(1).Name = "ADPCM"
        staticCodecTab(1).codecType = 1
        staticCodecTab(1).ROOTTYPE = "WAV"

        staticCodecTab(2).code = &H6
        staticCodecTab(2).Name = "ALAW"
        staticCodecTab(2).codecType = 1
        staticCodecTab(2).ROOTTYPE = "WAV"

        staticCodecTab(3).code = &H7
        staticCodecTab(3).Name = "MULAW"
        staticCodecTab(3).codecType = 1
        staticCodecTab(3).ROOTTYPE = "WAV"

        staticCodecTab(4).code = &H50
        staticCodecTab(4).Name = "MPEG (MP1/MP2)"
        staticCodecTab(4).codecType = 1
        staticCodecTab(4).ROOTTYPE = "MPEG"

        staticCodecTab(5).code = &H55
        staticCodecTab(5).Name = "MP3"
        staticCodecTab(5).codecType = 1
        staticCodecTab(5).ROOTTYPE = "MP3"

        staticCodecTab(6).code = &H92
        staticCodecTab(6).Name = "Dolby AC3 SPDIF"
        staticCodecTab(6).codecType = 1
        staticCodecTab(6).ROOTTYPE = "AC3"

        staticCodecTab(7).code = &HB0
        staticCodecTab(7).Name = "NEC AAC"
        staticCodecTab(7).codecType = 1
        staticCodecTab(7).ROOTTYPE = "AAC"

        staticCodecTab(8).code = &HFF
        staticCodecTab(8).Name = "AAC"
        staticCodecTab(8).codecType = 1
        staticCodecTab(8).ROOTTYPE = "AAC"

        staticCodecTab(9).code = &H102
        staticCodecTab(9).Name = "ALAW"
        staticCodecTab(9).codecType = 1
        staticCodecTab(9).ROOTTYPE = "WAV"

        staticCodecTab(10).code = &H103
        staticCodecTab(10).Name = "ADPCM"
        staticCodecTab(10).codecType = 1
        staticCodecTab(10).ROOTTYPE = "WAV"

        staticCodecTab(11).code = &H160
        staticCodecTab(11).Name = "WMA v1"
        staticCodecTab(11).codecType = 1
        staticCodecTab(11).ROOTTYPE = "WMA"

        staticCodecTab(12).code = &H161
        staticCodecTab(12).Name = "WMA v2"
        staticCodecTab(12).codecType = 1
        staticCodecTab(12).ROOTTYPE = "WMA"

        staticCodecTab(13).code = &H162
        staticCodecTab(13).Name = "Windows Media Audio 9 Professional"
        staticCodecTab(13).codecType = 1
        staticCodecTab(13).ROOTTYPE = "WMA"

        staticCodecTab(14).code = &H163
        staticCodecTab(14).Name = "Windows Media Audio 9 Lossless"
        staticCodecTab(14).codecType = 1
        staticCodecTab(14).ROOTTYPE = "WMA"

        staticCodecTab(15).code = &H180
        staticCodecTab(15).Name = "MPEG2AAC"
        staticCodecTab(15).codecType = 1
        staticCodecTab(15).ROOTTYPE = "AAC"

        staticCodecTab(16).code = &H2000
        staticCodecTab(16).Name = "Dolby AC3"
        staticCodecTab(16).codecType = 1
        staticCodecTab(16).ROOTTYPE = "AC3"

        ' DTS is grouped under the AC3 root type, so checks on ROOTTYPE treat it like Dolby AC3.
        staticCodecTab(17).code = &H2001
        staticCodecTab(17).Name = "Dolby DTS"
        staticCodecTab(17).codecType = 1
        staticCodecTab(17).ROOTTYPE = "AC3"

        staticCodecTab(18).code = &H4143
        staticCodecTab(18).Name = "Divio MPEG-4 AAC audio"
        staticCodecTab(18).codecType = 1
        staticCodecTab(18).ROOTTYPE = "AAC"

        staticCodecTab(19).code = &H564C
        staticCodecTab(19).Name = "LEAD Vorbis"
        staticCodecTab(19).codecType = 1
        staticCodecTab(19).ROOTTYPE = "OGG"

        ' WavPack sits in the WAV family rather than having a root type of its own.
        staticCodecTab(20).code = &H5756
        staticCodecTab(20).Name = "WavPack Audio"
        staticCodecTab(20).codecType = 1
        staticCodecTab(20).ROOTTYPE = "WAV"

        staticCodecTab(21).code = &H674F
        staticCodecTab(21).Name = "Ogg Vorbis 1"
        staticCodecTab(21).codecType = 1
        staticCodecTab(21).ROOTTYPE = "OGG"

        staticCodecTab(22).code = &H6750
        staticCodecTab(22).Name = "Ogg Vorbis 2"
        staticCodecTab(22).codecType = 1
        staticCodecTab(22).ROOTTYPE = "OGG"

        staticCodecTab(23).code = &H6751
        staticCodecTab(23).Name = "Ogg Vorbis 3"
        staticCodecTab(23).codecType = 1
        staticCodecTab(23).ROOTTYPE = "OGG"

        staticCodecTab(24).code = &H676F
        staticCodecTab(24).Name = "Ogg Vorbis 1 PLUS"
        staticCodecTab(24).codecType = 1
        staticCodecTab(24).ROOTTYPE = "OGG"

        staticCodecTab(25).code = &H6770
        staticCodecTab(25).Name = "Ogg Vorbis 2 PLUS"
        staticCodecTab(25).codecType = 1
        staticCodecTab(25).ROOTTYPE = "OGG"

        staticCodecTab(26).code = &H6771
        staticCodecTab(26).Name = "Ogg Vorbis 3 PLUS"
        staticCodecTab(26).codecType = 1
        staticCodecTab(26).ROOTTYPE = "OGG"

        staticCodecTab(27).code = &H706D
        staticCodecTab(27).Name = "FAAD AAC"
        staticCodecTab(27).codecType = 1
        staticCodecTab(27).ROOTTYPE = "AAC"

        staticCodecTab(28).code = &H7A21
        staticCodecTab(28).Name = "GSM-AMR (CBR, no SID)"
        staticCodecTab(28).codecType = 1
        staticCodecTab(28).ROOTTYPE = "AMR"

        staticCodecTab(29).code = &H7A22
        staticCodecTab(29).Name = "GSM-AMR (VBR w/SID)"
        staticCodecTab(29).codecType = 1
        staticCodecTab(29).ROOTTYPE = "AMR"

        staticCodecTab(30).code = &HA104
        staticCodecTab(30).Name = "VOICEAGE AMR WB"
        staticCodecTab(30).codecType = 1
        staticCodecTab(30).ROOTTYPE = "AMR"

        staticCodecTab(31).code = &HA106
        staticCodecTab(31).Name = "AAC"
        staticCodecTab(31).codecType = 1
        staticCodecTab(31).ROOTTYPE = "AAC"

        ' Last row, at the array's upper bound; &HF1AC is the largest code in the table.
        staticCodecTab(32).code = &HF1AC
        staticCodecTab(32).Name = "FLAC"
        staticCodecTab(32).codecType = 1
        staticCodecTab(32).ROOTTYPE = "FLAC"
    End Sub
End Class
