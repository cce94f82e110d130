' Finds where MicroStation is installed and fills 256-entry color tables, either from a fixed
' built-in palette or from a binary file. CheckMicrostation reads the local-machine registry and
' hands back a workspace path through its ByRef argument. DefaultColorTable allocates and fills
' the array itself. LoadColorTable only overwrites entries, so it needs an array of at least 256
' entries that already exists, such as one made by DefaultColorTable. The array is passed ByRef
' through both color methods, so a caller can create the palette with one and then refresh it from
' a file with the other.
Option Strict On

Imports System.IO
Imports Microsoft.Win32

Module DgnFunctions

    ''' <summary>
    ''' Check if Microstation is installed
    ''' </summary>
    ''' <param name="MsV8WorkSpace">Workspace</param>
    ''' <returns>True if Microstation is installed</returns>
    Public Function CheckMicrostation(ByRef MsV8WorkSpace As String) As Boolean

        ' Holds the vendor key for whichever registry branch applies; it is closed after its
        ' subkeys are scanned, and it stays Nothing if the key is absent.
        Dim pathkey As RegistryKey

        ' Starts as not installed, so any path that finds nothing returns False.
        Dim IsInstalled As Boolean = False

        ' Environment.Is64BitOperatingSystem reports the bitness of Windows, not of this process,
        ' so a 32-bit build on 64-bit Windows still takes the Wow6432Node branch.
        If Environment.Is64BitOperatingSystem = True Then
            ' On 64-bit Windows the lookup goes through the Wow6432Node part of
            ' HKEY_LOCAL_MACHINE, which holds the registry view for 32-bit programs.
            pathkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Bentley\\Microstation")
            If pathkey IsNot Nothing Then
                ' GetSubKeyNames returns an empty array when the key has no children; the loop
                ' then does nothing, and the 64-bit branch reports not installed.
                Dim SubKeyNames As String() = pathkey.GetSubKeyNames()

                For Each SubKeyName As String In SubKeyNames
                    ' Only subkeys whose names begin with a brace are treated as install entries;
                    ' every other subkey is ignored.
                    If SubKeyName.StartsWith("{") Then
                        Dim pathkey2 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Bentley\\Microstation\\" & SubKeyName)
                        ' Each matching subkey overwrites MsV8WorkSpace, so with several
                        ' brace-named subkeys the last one in GetSubKeyNames order decides the
                        ' result. If WorkspacePath is missing, GetValue returns Nothing and CStr
                        ' passes Nothing on to the caller.
                        MsV8WorkSpace = CStr(pathkey2.GetValue("WorkspacePath"))
                        pathkey2.Close()
                        ' In this branch the method reports installed only once a brace-named
                        ' subkey has been read, not just because the vendor key exists.
                        IsInstalled = True
                    End If
                Next
                ' The parent key is closed only after the loop, because the loop enumerates its
                ' subkey names.
                pathkey.Close()
            Else
                ' The vendor key is absent, so the flag stays False and MsV8WorkSpace keeps
                ' whatever value the caller passed in.
                IsInstalled = False
            End If

        Else
            ' On 32-bit Windows there is no redirected view, so the lookup uses the path directly
            ' under SOFTWARE.
            pathkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Bentley\\Microstation")
            If pathkey IsNot Nothing Then
                ' Unlike the 64-bit branch, this branch sets the flag as soon as the vendor key
                ' opens. It returns True even when no brace-named subkey exists, and in that case
                ' MsV8WorkSpace is left unchanged.
                IsInstalled = True
                Dim SubKeyNames As String() = pathkey.GetSubKeyNames()

                For Each SubKeyName As String In SubKeyNames
                    If SubKeyName.StartsWith("{") Then
                        ' The full subkey path is rebuilt from the parent path and the subkey
                        ' name, so the parent must stay under the same root for this path to
                        ' match.
                        Dim pathkey2 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Bentley\\Microstation\\" & SubKeyName)
                        ' The same last-match-wins rule as the 64-bit branch applies: each
                        ' brace-named subkey replaces the workspace path read before it.
                        MsV8WorkSpace = CStr(pathkey2.GetValue("WorkspacePath"))
                        pathkey2.Close()
                    End If
                Next
                pathkey.Close()
            Else
                IsInstalled = False
            End If
        End If

        ' MsV8WorkSpace is written only when a brace-named subkey is found, so callers should not
        ' rely on it unless it was set.
        Return IsInstalled

    End Function

    ''' <summary>
    ''' Builds a fixed 256-color palette and always returns True. ReDim ColorTable(255) creates a
    ''' new array with indices 0 to 255, and because the parameter is ByRef the caller's variable
    ''' now points to it; an array passed in is replaced, not changed in place. Entry 0 is white,
    ''' entries 1 to 14 are set one by one, and from index 15 on the colors follow a regular pattern
    ''' in blocks of 16. Entries 254 and 255 are then set to fixed values.
    ''' </summary>
    Public Function DefaultColorTable(ByRef ColorTable As System.Drawing.Color()) As Boolean
        ' Every index from 0 to 255 is assigned below, so no entry keeps the default empty Color
        ' value.
        ReDim ColorTable(255)

        ' Color.FromArgb with three arguments takes red, green and blue and sets alpha to 255, so
        ' every entry in this table is fully opaque.
        ColorTable(0) = System.Drawing.Color.FromArgb(255, 255, 255)
        ColorTable(1) = System.Drawing.Color.FromArgb(0, 0, 255)
        ColorTable(2) = System.Drawing.Color.FromArgb(0, 255, 0)
        ColorTable(3) = System.Drawing.Color.FromArgb(255, 0, 0)
        ColorTable(4) = System.Drawing.Color.FromArgb(255, 255, 0)
        ColorTable(5) = System.Drawing.Color.FromArgb(255, 0, 255)
        ColorTable(6) = System.Drawing.Color.FromArgb(255, 127, 0)
        ColorTable(7) = System.Drawing.Color.FromArgb(0, 255, 255)
        ColorTable(8) = System.Drawing.Color.FromArgb(64, 64, 64)
        ColorTable(9) = System.Drawing.Color.FromArgb(192, 192, 192)
        ColorTable(10) = System.Drawing.Color.FromArgb(254, 0, 96)
        ColorTable(11) = System.Drawing.Color.FromArgb(160, 224, 0)
        ColorTable(12) = System.Drawing.Color.FromArgb(0, 254, 160)
        ColorTable(13) = System.Drawing.Color.FromArgb(128, 0, 160)
        ColorTable(14) = System.Drawing.Color.FromArgb(176, 176, 176)
        ' From index 15 the table runs in blocks of 16 entries, and each block uses one brightness
        ' level L. The first block, starting here, has L = 240. Each block holds cyan, gray, blue,
        ' green, red, yellow, magenta and orange, then the same eight colors again.
        ColorTable(15) = System.Drawing.Color.FromArgb(0, 240, 240)
        ColorTable(16) = System.Drawing.Color.FromArgb(240, 240, 240)
        ColorTable(17) = System.Drawing.Color.FromArgb(0, 0, 240)
        ColorTable(18) = System.Drawing.Color.FromArgb(0, 240, 0)
        ColorTable(19) = System.Drawing.Color.FromArgb(240, 0, 0)
        ColorTable(20) = System.Drawing.Color.FromArgb(240, 240, 0)
        ColorTable(21) = System.Drawing.Color.FromArgb(240, 0, 240)
        ColorTable(22) = System.Drawing.Color.FromArgb(240, 122, 0)
        ColorTable(23) = System.Drawing.Color.FromArgb(0, 240, 240)
        ColorTable(24) = System.Drawing.Color.FromArgb(240, 240, 240)
        ColorTable(25) = System.Drawing.Color.FromArgb(0, 0, 240)
        ColorTable(26) = System.Drawing.Color.FromArgb(0, 240, 0)
        ColorTable(27) = System.Drawing.Color.FromArgb(240, 0, 0)
        ColorTable(28) = System.Drawing.Color.FromArgb(240, 240, 0)
        ColorTable(29) = System.Drawing.Color.FromArgb(240, 0, 240)
        ColorTable(30) = System.Drawing.Color.FromArgb(240, 122, 0)
        ' Each new block lowers L by 15, and lowers the green part of its orange by 5. This block,
        ' from 31 to 46, uses L = 225 and orange (225, 117, 0).
        ColorTable(31) = System.Drawing.Color.FromArgb(0, 225, 225)
        ColorTable(32) = System.Drawing.Color.FromArgb(225, 225, 225)
        ColorTable(33) = System.Drawing.Color.FromArgb(0, 0, 225)
        ColorTable(34) = System.Drawing.Color.FromArgb(0, 225, 0)
        ColorTable(35) = System.Drawing.Color.FromArgb(225, 0, 0)
        ColorTable(36) = System.Drawing.Color.FromArgb(225, 225, 0)
        ColorTable(37) = System.Drawing.Color.FromArgb(225, 0, 225)
        ColorTable(38) = System.Drawing.Color.FromArgb(225, 117, 0)
        ColorTable(39) = System.Drawing.Color.FromArgb(0, 225, 225)
        ColorTable(40) = System.Drawing.Color.FromArgb(225, 225, 225)
        ColorTable(41) = System.Drawing.Color.FromArgb(0, 0, 225)
        ColorTable(42) = System.Drawing.Color.FromArgb(0, 225, 0)
        ColorTable(43) = System.Drawing.Color.FromArgb(225, 0, 0)
        ColorTable(44) = System.Drawing.Color.FromArgb(225, 225, 0)
        ColorTable(45) = System.Drawing.Color.FromArgb(225, 0, 225)
        ColorTable(46) = System.Drawing.Color.FromArgb(225, 117, 0)
        ColorTable(47) = System.Drawing.Color.FromArgb(0, 210, 210)
        ColorTable(48) = System.Drawing.Color.FromArgb(210, 210, 210)
        ColorTable(49) = System.Drawing.Color.FromArgb(0, 0, 210)
        ColorTable(50) = System.Drawing.Color.FromArgb(0, 210, 0)
        ColorTable(51) = System.Drawing.Color.FromArgb(210, 0, 0)
        ColorTable(52) = System.Drawing.Color.FromArgb(210, 210, 0)
        ColorTable(53) = System.Drawing.Color.FromArgb(210, 0, 210)
        ColorTable(54) = System.Drawing.Color.FromArgb(210, 112, 0)
        ColorTable(55) = System.Drawing.Color.FromArgb(0, 210, 210)
        ColorTable(56) = System.Drawing.Color.FromArgb(210, 210, 210)
        ColorTable(57) = System.Drawing.Color.FromArgb(0, 0, 210)
        ColorTable(58) = System.Drawing.Color.FromArgb(0, 210, 0)
        ColorTable(59) = System.Drawing.Color.FromArgb(210, 0, 0)
        ColorTable(60) = System.Drawing.Color.FromArgb(210, 210, 0)
        ColorTable(61) = System.Drawing.Color.FromArgb(210, 0, 210)
        ColorTable(62) = System.Drawing.Color.FromArgb(210, 112, 0)
        ColorTable(63) = System.Drawing.Color.FromArgb(0, 195, 195)
        ColorTable(64) = System.Drawing.Color.FromArgb(195, 195, 195)
        ColorTable(65) = System.Drawing.Color.FromArgb(0, 0, 195)
        ColorTable(66) = System.Drawing.Color.FromArgb(0, 195, 0)
        ColorTable(67) = System.Drawing.Color.FromArgb(195, 0, 0)
        ColorTable(68) = System.Drawing.Color.FromArgb(195, 195, 0)
        ColorTable(69) = System.Drawing.Color.FromArgb(195, 0, 195)
        ColorTable(70) = System.Drawing.Color.FromArgb(195, 107, 0)
        ColorTable(71) = System.Drawing.Color.FromArgb(0, 195, 195)
        ColorTable(72) = System.Drawing.Color.FromArgb(195, 195, 195)
        ColorTable(73) = System.Drawing.Color.FromArgb(0, 0, 195)
        ColorTable(74) = System.Drawing.Color.FromArgb(0, 195, 0)
        ColorTable(75) = System.Drawing.Color.FromArgb(195, 0, 0)
        ColorTable(76) = System.Drawing.Color.FromArgb(195, 195, 0)
        ColorTable(77) = System.Drawing.Color.FromArgb(195, 0, 195)
        ColorTable(78) = System.Drawing.Color.FromArgb(195, 107, 0)
        ColorTable(79) = System.Drawing.Color.FromArgb(0, 180, 180)
        ColorTable(80) = System.Drawing.Color.FromArgb(180, 180, 180)
        ColorTable(81) = System.Drawing.Color.FromArgb(0, 0, 180)
        ColorTable(82) = System.Drawing.Color.FromArgb(0, 180, 0)
        ColorTable(83) = System.Drawing.Color.FromArgb(180, 0, 0)
        ColorTable(84) = System.Drawing.Color.FromArgb(180, 180, 0)
        ColorTable(85) = System.Drawing.Color.FromArgb(180, 0, 180)
        ColorTable(86) = System.Drawing.Color.FromArgb(180, 102, 0)
        ColorTable(87) = System.Drawing.Color.FromArgb(0, 180, 180)
        ColorTable(88) = System.Drawing.Color.FromArgb(180, 180, 180)
        ColorTable(89) = System.Drawing.Color.FromArgb(0, 0, 180)
        ColorTable(90) = System.Drawing.Color.FromArgb(0, 180, 0)
        ColorTable(91) = System.Drawing.Color.FromArgb(180, 0, 0)
        ColorTable(92) = System.Drawing.Color.FromArgb(180, 180, 0)
        ColorTable(93) = System.Drawing.Color.FromArgb(180, 0, 180)
        ColorTable(94) = System.Drawing.Color.FromArgb(180, 102, 0)
        ColorTable(95) = System.Drawing.Color.FromArgb(0, 165, 165)
        ColorTable(96) = System.Drawing.Color.FromArgb(165, 165, 165)
        ColorTable(97) = System.Drawing.Color.FromArgb(0, 0, 165)
        ColorTable(98) = System.Drawing.Color.FromArgb(0, 165, 0)
        ColorTable(99) = System.Drawing.Color.FromArgb(165, 0, 0)
        ' For index i from 15 to 253, the block is (i - 15) \ 16 and L = 240 - 15 * block. The
        ' position in the block is (i - 15) Mod 8. For i = 100: block 5, so L = 165, and position
        ' 5 is yellow, which gives (165, 165, 0) here.
        ColorTable(100) = System.Drawing.Color.FromArgb(165, 165, 0)
        ColorTable(101) = System.Drawing.Color.FromArgb(165, 0, 165)
        ColorTable(102) = System.Drawing.Color.FromArgb(165, 97, 0)
        ColorTable(103) = System.Drawing.Color.FromArgb(0, 165, 165)
        ColorTable(104) = System.Drawing.Color.FromArgb(165, 165, 165)
        ColorTable(105) = System.Drawing.Color.FromArgb(0, 0, 165)
        ColorTable(106) = System.Drawing.Color.FromArgb(0, 165, 0)
        ColorTable(107) = System.Drawing.Color.FromArgb(165, 0, 0)
        ColorTable(108) = System.Drawing.Color.FromArgb(165, 165, 0)
        ColorTable(109) = System.Drawing.Color.FromArgb(165, 0, 165)
        ColorTable(110) = System.Drawing.Color.FromArgb(165, 97, 0)
        ColorTable(111) = System.Drawing.Color.FromArgb(0, 150, 150)
        ColorTable(112) = System.Drawing.Color.FromArgb(150, 150, 150)
        ColorTable(113) = System.Drawing.Color.FromArgb(0, 0, 150)
        ColorTable(114) = System.Drawing.Color.FromArgb(0, 150, 0)
        ColorTable(115) = System.Drawing.Color.FromArgb(150, 0, 0)
        ColorTable(116) = System.Drawing.Color.FromArgb(150, 150, 0)
        ColorTable(117) = System.Drawing.Color.FromArgb(150, 0, 150)
        ColorTable(118) = System.Drawing.Color.FromArgb(150, 92, 0)
        ColorTable(119) = System.Drawing.Color.FromArgb(0, 150, 150)
        ColorTable(120) = System.Drawing.Color.FromArgb(150, 150, 150)
        ColorTable(121) = System.Drawing.Color.FromArgb(0, 0, 150)
        ColorTable(122) = System.Drawing.Color.FromArgb(0, 150, 0)
        ColorTable(123) = System.Drawing.Color.FromArgb(150, 0, 0)
        ColorTable(124) = System.Drawing.Color.FromArgb(150, 150, 0)
        ColorTable(125) = System.Drawing.Color.FromArgb(150, 0, 150)
        ColorTable(126) = System.Drawing.Color.FromArgb(150, 92, 0)
        ColorTable(127) = System.Drawing.Color.FromArgb(0, 135, 135)
        ColorTable(128) = System.Drawing.Color.FromArgb(135, 135, 135)
        ColorTable(129) = System.Drawing.Color.FromArgb(0, 0, 135)
        ColorTable(130) = System.Drawing.Color.FromArgb(0, 135, 0)
        ColorTable(131) = System.Drawing.Color.FromArgb(135, 0, 0)
        ColorTable(132) = System.Drawing.Color.FromArgb(135, 135, 0)
        ColorTable(133) = System.Drawing.Color.FromArgb(135, 0, 135)
        ColorTable(134) = System.Drawing.Color.FromArgb(135, 87, 0)
        ColorTable(135) = System.Drawing.Color.FromArgb(0, 135, 135)
        ColorTable(136) = System.Drawing.Color.FromArgb(135, 135, 135)
        ColorTable(137) = System.Drawing.Color.FromArgb(0, 0, 135)
        ColorTable(138) = System.Drawing.Color.FromArgb(0, 135, 0)
        ColorTable(139) = System.Drawing.Color.FromArgb(135, 0, 0)
        ColorTable(140) = System.Drawing.Color.FromArgb(135, 135, 0)
        ColorTable(141) = System.Drawing.Color.FromArgb(135, 0, 135)
        ColorTable(142) = System.Drawing.Color.FromArgb(135, 87, 0)
        ColorTable(143) = System.Drawing.Color.FromArgb(0, 120, 120)
        ColorTable(144) = System.Drawing.Color.FromArgb(120, 120, 120)
        ColorTable(145) = System.Drawing.Color.FromArgb(0, 0, 120)
        ColorTable(146) = System.Drawing.Color.FromArgb(0, 120, 0)
        ColorTable(147) = System.Drawing.Color.FromArgb(120, 0, 0)
        ColorTable(148) = System.Drawing.Color.FromArgb(120, 120, 0)
        ColorTable(149) = System.Drawing.Color.FromArgb(120, 0, 120)
        ColorTable(150) = System.Drawing.Color.FromArgb(120, 82, 0)
        ColorTable(151) = System.Drawing.Color.FromArgb(0, 120, 120)
        ColorTable(152) = System.Drawing.Color.FromArgb(120, 120, 120)
        ColorTable(153) = System.Drawing.Color.FromArgb(0, 0, 120)
        ColorTable(154) = System.Drawing.Color.FromArgb(0, 120, 0)
        ColorTable(155) = System.Drawing.Color.FromArgb(120, 0, 0)
        ColorTable(156) = System.Drawing.Color.FromArgb(120, 120, 0)
        ColorTable(157) = System.Drawing.Color.FromArgb(120, 0, 120)
        ColorTable(158) = System.Drawing.Color.FromArgb(120, 82, 0)
        ColorTable(159) = System.Drawing.Color.FromArgb(0, 105, 105)
        ColorTable(160) = System.Drawing.Color.FromArgb(105, 105, 105)
        ColorTable(161) = System.Drawing.Color.FromArgb(0, 0, 105)
        ColorTable(162) = System.Drawing.Color.FromArgb(0, 105, 0)
        ColorTable(163) = System.Drawing.Color.FromArgb(105, 0, 0)
        ColorTable(164) = System.Drawing.Color.FromArgb(105, 105, 0)
        ColorTable(165) = System.Drawing.Color.FromArgb(105, 0, 105)
        ColorTable(166) = System.Drawing.Color.FromArgb(105, 77, 0)
        ColorTable(167) = System.Drawing.Color.FromArgb(0, 105, 105)
        ColorTable(168) = System.Drawing.Color.FromArgb(105, 105, 105)
        ColorTable(169) = System.Drawing.Color.FromArgb(0, 0, 105)
        ColorTable(170) = System.Drawing.Color.FromArgb(0, 105, 0)
        ColorTable(171) = System.Drawing.Color.FromArgb(105, 0, 0)
        ColorTable(172) = System.Drawing.Color.FromArgb(105, 105, 0)
        ColorTable(173) = System.Drawing.Color.FromArgb(105, 0, 105)
        ColorTable(174) = System.Drawing.Color.FromArgb(105, 77, 0)
        ColorTable(175) = System.Drawing.Color.FromArgb(0, 90, 90)
        ColorTable(176) = System.Drawing.Color.FromArgb(90, 90, 90)
        ColorTable(177) = System.Drawing.Color.FromArgb(0, 0, 90)
        ColorTable(178) = System.Drawing.Color.FromArgb(0, 90, 0)
        ColorTable(179) = System.Drawing.Color.FromArgb(90, 0, 0)
        ColorTable(180) = System.Drawing.Color.FromArgb(90, 90, 0)
        ColorTable(181) = System.Drawing.Color.FromArgb(90, 0, 90)
        ColorTable(182) = System.Drawing.Color.FromArgb(90, 72, 0)
        ColorTable(183) = System.Drawing.Color.FromArgb(0, 90, 90)
        ColorTable(184) = System.Drawing.Color.FromArgb(90, 90, 90)
        ColorTable(185) = System.Drawing.Color.FromArgb(0, 0, 90)
        ColorTable(186) = System.Drawing.Color.FromArgb(0, 90, 0)
        ColorTable(187) = System.Drawing.Color.FromArgb(90, 0, 0)
        ColorTable(188) = System.Drawing.Color.FromArgb(90, 90, 0)
        ColorTable(189) = System.Drawing.Color.FromArgb(90, 0, 90)
        ColorTable(190) = System.Drawing.Color.FromArgb(90, 72, 0)
        ColorTable(191) = System.Drawing.Color.FromArgb(0, 75, 75)
        ColorTable(192) = System.Drawing.Color.FromArgb(75, 75, 75)
        ColorTable(193) = System.Drawing.Color.FromArgb(0, 0, 75)
        ColorTable(194) = System.Drawing.Color.FromArgb(0, 75, 0)
        ColorTable(195) = System.Drawing.Color.FromArgb(75, 0, 0)
        ColorTable(196) = System.Drawing.Color.FromArgb(75, 75, 0)
        ColorTable(197) = System.Drawing.Color.FromArgb(75, 0, 75)
        ColorTable(198) = System.Drawing.Color.FromArgb(75, 67, 0)
        ColorTable(199) = System.Drawing.Color.FromArgb(0, 75, 75)
        ColorTable(200) = System.Drawing.Color.FromArgb(75, 75, 75)
        ColorTable(201) = System.Drawing.Color.FromArgb(0, 0, 75)
        ColorTable(202) = System.Drawing.Color.FromArgb(0, 75, 0)
        ColorTable(203) = System.Drawing.Color.FromArgb(75, 0, 0)
        ColorTable(204) = System.Drawing.Color.FromArgb(75, 75, 0)
        ColorTable(205) = System.Drawing.Color.FromArgb(75, 0, 75)
        ColorTable(206) = System.Drawing.Color.FromArgb(75, 67, 0)
        ColorTable(207) = System.Drawing.Color.FromArgb(0, 60, 60)
        ColorTable(208) = System.Drawing.Color.FromArgb(60, 60, 60)
        ColorTable(209) = System.Drawing.Color.FromArgb(0, 0, 60)
        ColorTable(210) = System.Drawing.Color.FromArgb(0, 60, 0)
        ColorTable(211) = System.Drawing.Color.FromArgb(60, 0, 0)
        ColorTable(212) = System.Drawing.Color.FromArgb(60, 60, 0)
        ColorTable(213) = System.Drawing.Color.FromArgb(60, 0, 60)
        ' Orange's green part falls more slowly than L. By this block, with L = 60, orange is (60,
        ' 62, 0), and its green is larger than its red.
        ColorTable(214) = System.Drawing.Color.FromArgb(60, 62, 0)
        ColorTable(215) = System.Drawing.Color.FromArgb(0, 60, 60)
        ColorTable(216) = System.Drawing.Color.FromArgb(60, 60, 60)
        ColorTable(217) = System.Drawing.Color.FromArgb(0, 0, 60)
        ColorTable(218) = System.Drawing.Color.FromArgb(0, 60, 0)
        ColorTable(219) = System.Drawing.Color.FromArgb(60, 0, 0)
        ColorTable(220) = System.Drawing.Color.FromArgb(60, 60, 0)
        ColorTable(221) = System.Drawing.Color.FromArgb(60, 0, 60)
        ColorTable(222) = System.Drawing.Color.FromArgb(60, 62, 0)
        ColorTable(223) = System.Drawing.Color.FromArgb(0, 45, 45)
        ColorTable(224) = System.Drawing.Color.FromArgb(45, 45, 45)
        ColorTable(225) = System.Drawing.Color.FromArgb(0, 0, 45)
        ColorTable(226) = System.Drawing.Color.FromArgb(0, 45, 0)
        ColorTable(227) = System.Drawing.Color.FromArgb(45, 0, 0)
        ColorTable(228) = System.Drawing.Color.FromArgb(45, 45, 0)
        ColorTable(229) = System.Drawing.Color.FromArgb(45, 0, 45)
        ColorTable(230) = System.Drawing.Color.FromArgb(45, 57, 0)
        ColorTable(231) = System.Drawing.Color.FromArgb(0, 45, 45)
        ColorTable(232) = System.Drawing.Color.FromArgb(45, 45, 45)
        ColorTable(233) = System.Drawing.Color.FromArgb(0, 0, 45)
        ColorTable(234) = System.Drawing.Color.FromArgb(0, 45, 0)
        ColorTable(235) = System.Drawing.Color.FromArgb(45, 0, 0)
        ColorTable(236) = System.Drawing.Color.FromArgb(45, 45, 0)
        ColorTable(237) = System.Drawing.Color.FromArgb(45, 0, 45)
        ColorTable(238) = System.Drawing.Color.FromArgb(45, 57, 0)
        ' The last block starts at 239 with L = 30. It would end at 254, but entry 254 is set to a
        ' different value below, so only entries 239 to 253 follow the pattern.
        ColorTable(239) = System.Drawing.Color.FromArgb(0, 30, 30)
        ColorTable(240) = System.Drawing.Color.FromArgb(30, 30, 30)
        ColorTable(241) = System.Drawing.Color.FromArgb(0, 0, 30)
        ColorTable(242) = System.Drawing.Color.FromArgb(0, 30, 0)
        ColorTable(243) = System.Drawing.Color.FromArgb(30, 0, 0)
        ColorTable(244) = System.Drawing.Color.FromArgb(30, 30, 0)
        ColorTable(245) = System.Drawing.Color.FromArgb(30, 0, 30)
        ColorTable(246) = System.Drawing.Color.FromArgb(30, 52, 0)
        ColorTable(247) = System.Drawing.Color.FromArgb(0, 30, 30)
        ColorTable(248) = System.Drawing.Color.FromArgb(30, 30, 30)
        ColorTable(249) = System.Drawing.Color.FromArgb(0, 0, 30)
        ColorTable(250) = System.Drawing.Color.FromArgb(0, 30, 0)
        ColorTable(251) = System.Drawing.Color.FromArgb(30, 0, 0)
        ColorTable(252) = System.Drawing.Color.FromArgb(30, 30, 0)
        ColorTable(253) = System.Drawing.Color.FromArgb(30, 0, 30)
        ' Entry 254 breaks the pattern and is set to the same light gray as entry 9. Entry 255 is
        ' black.
        ColorTable(254) = System.Drawing.Color.FromArgb(192, 192, 192)
        ColorTable(255) = System.Drawing.Color.FromArgb(0, 0, 0)

        ' No input can fail here, so the result is always True.
        Return True
    End Function

    ''' <summary>
    ''' Reads 256 colors of three bytes each, 768 bytes in all, from the start of the file into an
    ''' array the caller already owns. The array is not resized, so it must already have indices up
    ''' to 255; a Nothing array or a shorter one throws. Any failure reaches the caller as an
    ''' exception, so True only means that every read succeeded.
    ''' </summary>
    Public Function LoadColorTable(ByVal FileName As String, ByRef ColorTable As System.Drawing.Color()) As Boolean
        ' The file is opened for reading only and shared with other programs, so a read-only file
        ' or one held open elsewhere loads; a missing file throws. The Using block closes the
        ' reader and the underlying stream even when a read fails.
        Using BinReader As New BinaryReader(File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ' The first three bytes of the file belong to entry 255, not entry 0. VB evaluates
            ' arguments from left to right, so they are read as red, green and blue in that order.
            ' For a file that starts with bytes 10, 20, 30, entry 255 becomes (10, 20, 30).
            ColorTable(255) = System.Drawing.Color.FromArgb(BinReader.ReadByte(), BinReader.ReadByte(), BinReader.ReadByte())
            ' After the leading triple the loop fills entries 0 to 254 in order, so entry i comes
            ' from byte offsets 3 + 3 * i to 5 + 3 * i. Entry 254 therefore ends at byte 767.
            For i As Integer = 0 To 254

                ' If the file ends early, ReadByte throws EndOfStreamException. Entries already
                ' written keep their new values, and the entries after them keep their old ones.
                ' Any bytes past 768 are never read.
                ColorTable(i) = System.Drawing.Color.FromArgb(BinReader.ReadByte(), BinReader.ReadByte(), BinReader.ReadByte())
            Next
        End Using

        ' This point is reached only after all 768 bytes are read, so returning True means the
        ' whole table was replaced.
        Return True
    End Function

End Module
