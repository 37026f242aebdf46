''' <summary>
''' Turns numeric hotkey codes into display text and forwards caught exceptions to the dialog form.
''' Init_HotKeyName fills a fixed array of names and runs from the module's constructor before any
''' member is first used. GetHotKeysName reads a code given as text, checks _dictHotKeys first and
''' falls back to that array. DetectErrorMsg joins an exception's message with the stack text from
''' GetErrorLineNumber and hands it to whatever form frmMainApp holds. The lookup and error methods
''' catch their own exceptions, so a failure shows up only as an empty or missing result.
''' </summary>
Public Module HotkeyModule
    ''' <summary>
    ''' Shared target for error reports. DetectErrorMsg does nothing while this is Nothing, so a
    ''' host must assign it before errors can be forwarded.
    ''' </summary>
    Public frmMainApp As frmDialogHotkey = Nothing

    ''' <summary>
    ''' An upper bound of 400 gives indexes 0 to 400. Only the indexes Init_HotKeyName assigns hold
    ''' text; the rest stay Nothing. Codes 12-48, 145-200, 261-270, 297-300 and 349-400 therefore
    ''' yield Nothing rather than an empty string.
    ''' </summary>
    Public _HotKeyName(400) As String
    ''' <summary>
    ''' Starts empty. An entry here takes precedence over the array for the same code, so a name can
    ''' be overridden, or a code above 400 named, without touching the array.
    ''' </summary>
    Public _dictHotKeys As New Dictionary(Of Integer, String)
    ' The names are filled once, before the panel or the host first reads them.
    Sub New()
        Init_HotKeyName()
    End Sub
    ''' <summary>
    ''' Returns the exception's stack trace as trimmed text, with file and line details where debug
    ''' symbols allow. If building the trace fails, it returns an empty string.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strError As String = ""
        Dim oTrace As Diagnostics.StackTrace = Nothing
        Try
            oTrace = New Diagnostics.StackTrace(oEx, True)
            strError = oTrace.ToString().Trim
        Catch ex As Exception

        End Try
        Return strError
    End Function
    ''' <summary>
    ''' Empty or non-numeric text falls back to code 0, which maps to an empty string unless the
    ''' dictionary holds key 0. CInt rounds fractional text, so "96.6" becomes 97 and gives
    ''' "Ctrl+F1". A code outside 0 to 400 that is not in the dictionary raises an index error, and
    ''' text too large for Integer raises an overflow; both are caught and return an empty string.
    ''' </summary>
    Public Function GetHotKeysName(strHotKey As String) As String
        Dim strReturn As String = ""
        Dim iHotKey As Integer = 0
        Try
            If strHotKey <> "" Then
                If IsNumeric(strHotKey) Then
                    iHotKey = CInt(strHotKey)
                End If
            End If
            ' The dictionary is checked first so custom names win. The IsNot Nothing check covers
            ' the public field being set to Nothing.
            If _dictHotKeys IsNot Nothing AndAlso _dictHotKeys.ContainsKey(iHotKey) Then
                strReturn = _dictHotKeys(iHotKey)
            Else
                ' Example: "271" misses the dictionary and reads the array, giving "Atl+Shift+A".
                strReturn = _HotKeyName(iHotKey)
            End If

        Catch ex As Exception

        End Try
        Return strReturn
    End Function
    ''' <summary>
    ''' Sends the caller's method name together with the exception message, a comma and the stack
    ''' text. Nothing is sent while frmMainApp is unset. A null exception, or a failure inside the
    ''' form's handler, is swallowed, so callers never see a second error.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            If frmMainApp IsNot Nothing Then
                frmMainApp.SendErrorMsgToMainApp(strMethodName, oEx.Message & ", " & GetErrorLineNumber(oEx))
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each modifier group follows one layout: twelve function keys, then digits 0-9, then letters
    ''' A-Z, 48 slots in a row. Example: Shift+Ctrl starts at 301, so M is 301 + 12 + 10 + 12 = 335.
    ''' Calling this again only rewrites the same entries and leaves _dictHotKeys untouched.
    ''' </summary>
    Public Sub Init_HotKeyName()
        ' Code 0 is what GetHotKeysName reads for empty or non-numeric input.
        _HotKeyName(0) = ""
        ' Plain function keys with no modifier occupy codes 1-11.
        _HotKeyName(1) = "F1"
        _HotKeyName(2) = "F2"
        _HotKeyName(3) = "F3"
        _HotKeyName(4) = "F4"
        _HotKeyName(5) = "F5"
        _HotKeyName(6) = "F6"
        _HotKeyName(7) = "F7"
        _HotKeyName(8) = "F8"
        _HotKeyName(9) = "F9"
        _HotKeyName(10) = "F10"
        _HotKeyName(11) = "F11"

        ' The Atl group starts at 49, with digits from 61 and letters from 71.
        _HotKeyName(49) = "Atl+F1"
        _HotKeyName(50) = "Atl+F2"
        _HotKeyName(51) = "Atl+F3"
        _HotKeyName(52) = "Atl+F4"
        _HotKeyName(53) = "Atl+F5"
        _HotKeyName(54) = "Atl+F6"
        _HotKeyName(55) = "Atl+F7"
        _HotKeyName(56) = "Atl+F8"
        _HotKeyName(57) = "Atl+F9"
        _HotKeyName(58) = "Atl+F10"
        _HotKeyName(59) = "Atl+F11"
        _HotKeyName(60) = "Atl+F12"

        _HotKeyName(61) = "Atl+0"
        _HotKeyName(62) = "Atl+1"
        _HotKeyName(63) = "Atl+2"
        _HotKeyName(64) = "Atl+3"
        _HotKeyName(65) = "Atl+4"
        _HotKeyName(66) = "Atl+5"
        _HotKeyName(67) = "Atl+6"
        _HotKeyName(68) = "Atl+7"
        _HotKeyName(69) = "Atl+8"
        _HotKeyName(70) = "Atl+9"
        _HotKeyName(71) = "Atl+A"
        _HotKeyName(72) = "Atl+B"
        _HotKeyName(73) = "Atl+C"
        _HotKeyName(74) = "Atl+D"
        _HotKeyName(75) = "Atl+E"
        _HotKeyName(76) = "Atl+F"
        _HotKeyName(77) = "Atl+G"
        _HotKeyName(78) = "Atl+H"
        _HotKeyName(79) = "Atl+I"
        _HotKeyName(80) = "Atl+J"
        _HotKeyName(81) = "Atl+K"
        _HotKeyName(82) = "Atl+L"
        _HotKeyName(83) = "Atl+M"
        _HotKeyName(84) = "Atl+N"
        _HotKeyName(85) = "Atl+O"
        _HotKeyName(86) = "Atl+P"
        _HotKeyName(87) = "Atl+Q"
        _HotKeyName(88) = "Atl+R"
        _HotKeyName(89) = "Atl+S"
        _HotKeyName(90) = "Atl+T"
        _HotKeyName(91) = "Atl+U"
        _HotKeyName(92) = "Atl+V"
        _HotKeyName(93) = "Atl+W"
        _HotKeyName(94) = "Atl+X"
        _HotKeyName(95) = "Atl+Y"
        _HotKeyName(96) = "Atl+Z"

        ' The Ctrl group starts at 97, 48 slots after the Atl group, and ends with Z at 144.
        _HotKeyName(97) = "Ctrl+F1"
        _HotKeyName(98) = "Ctrl+F2"
        _HotKeyName(99) = "Ctrl+F3"
        _HotKeyName(100) = "Ctrl+F4"
        _HotKeyName(101) = "Ctrl+F5"
        _HotKeyName(102) = "Ctrl+F6"
        _HotKeyName(103) = "Ctrl+F7"
        _HotKeyName(104) = "Ctrl+F8"
        _HotKeyName(105) = "Ctrl+F9"
        _HotKeyName(106) = "Ctrl+F10"
        _HotKeyName(107) = "Ctrl+F11"
        _HotKeyName(108) = "Ctrl+F12"

        _HotKeyName(109) = "Ctrl+0"
        _HotKeyName(110) = "Ctrl+1"
        _HotKeyName(111) = "Ctrl+2"
        _HotKeyName(112) = "Ctrl+3"
        _HotKeyName(113) = "Ctrl+4"
        _HotKeyName(114) = "Ctrl+5"
        _HotKeyName(115) = "Ctrl+6"
        _HotKeyName(116) = "Ctrl+7"
        _HotKeyName(117) = "Ctrl+8"
        _HotKeyName(118) = "Ctrl+9"
        _HotKeyName(119) = "Ctrl+A"
        _HotKeyName(120) = "Ctrl+B"
        _HotKeyName(121) = "Ctrl+C"
        _HotKeyName(122) = "Ctrl+D"
        _HotKeyName(123) = "Ctrl+E"
        _HotKeyName(124) = "Ctrl+F"
        _HotKeyName(125) = "Ctrl+G"
        _HotKeyName(126) = "Ctrl+H"
        _HotKeyName(127) = "Ctrl+I"
        _HotKeyName(128) = "Ctrl+J"
        _HotKeyName(129) = "Ctrl+K"
        _HotKeyName(130) = "Ctrl+L"
        _HotKeyName(131) = "Ctrl+M"
        _HotKeyName(132) = "Ctrl+N"
        _HotKeyName(133) = "Ctrl+O"
        _HotKeyName(134) = "Ctrl+P"
        _HotKeyName(135) = "Ctrl+Q"
        _HotKeyName(136) = "Ctrl+R"
        _HotKeyName(137) = "Ctrl+S"
        _HotKeyName(138) = "Ctrl+T"
        _HotKeyName(139) = "Ctrl+U"
        _HotKeyName(140) = "Ctrl+V"
        _HotKeyName(141) = "Ctrl+W"
        _HotKeyName(142) = "Ctrl+X"
        _HotKeyName(143) = "Ctrl+Y"
        _HotKeyName(144) = "Ctrl+Z"


        ' The Atl+Ctrl group starts at 201, leaving 145-200 unnamed.
        _HotKeyName(201) = "Atl+Ctrl+F1"
        _HotKeyName(202) = "Atl+Ctrl+F2"
        _HotKeyName(203) = "Atl+Ctrl+F3"
        _HotKeyName(204) = "Atl+Ctrl+F4"
        _HotKeyName(205) = "Atl+Ctrl+F5"
        _HotKeyName(206) = "Atl+Ctrl+F6"
        _HotKeyName(207) = "Atl+Ctrl+F7"
        _HotKeyName(208) = "Atl+Ctrl+F8"
        _HotKeyName(209) = "Atl+Ctrl+F9"
        _HotKeyName(210) = "Atl+Ctrl+F10"
        _HotKeyName(211) = "Atl+Ctrl+F11"
        _HotKeyName(212) = "Atl+Ctrl+F12"

        _HotKeyName(213) = "Atl+Ctrl+0"
        _HotKeyName(214) = "Atl+Ctrl+1"
        _HotKeyName(215) = "Atl+Ctrl+2"
        _HotKeyName(216) = "Atl+Ctrl+3"
        _HotKeyName(217) = "Atl+Ctrl+4"
        _HotKeyName(218) = "Atl+Ctrl+5"
        _HotKeyName(219) = "Atl+Ctrl+6"
        _HotKeyName(220) = "Atl+Ctrl+7"
        _HotKeyName(221) = "Atl+Ctrl+8"
        _HotKeyName(222) = "Atl+Ctrl+9"
        _HotKeyName(223) = "Atl+Ctrl+A"
        _HotKeyName(224) = "Atl+Ctrl+B"
        _HotKeyName(225) = "Atl+Ctrl+C"
        _HotKeyName(226) = "Atl+Ctrl+D"
        _HotKeyName(227) = "Atl+Ctrl+E"
        _HotKeyName(228) = "Atl+Ctrl+F"
        _HotKeyName(229) = "Atl+Ctrl+G"
        _HotKeyName(230) = "Atl+Ctrl+H"
        _HotKeyName(231) = "Atl+Ctrl+I"
        _HotKeyName(232) = "Atl+Ctrl+J"
        _HotKeyName(233) = "Atl+Ctrl+K"
        _HotKeyName(234) = "Atl+Ctrl+L"
        _HotKeyName(235) = "Atl+Ctrl+M"
        _HotKeyName(236) = "Atl+Ctrl+N"
        _HotKeyName(237) = "Atl+Ctrl+O"
        _HotKeyName(238) = "Atl+Ctrl+P"
        _HotKeyName(239) = "Atl+Ctrl+Q"
        _HotKeyName(240) = "Atl+Ctrl+R"
        _HotKeyName(241) = "Atl+Ctrl+S"
        _HotKeyName(242) = "Atl+Ctrl+T"
        _HotKeyName(243) = "Atl+Ctrl+U"
        _HotKeyName(244) = "Atl+Ctrl+V"
        _HotKeyName(245) = "Atl+Ctrl+W"
        _HotKeyName(246) = "Atl+Ctrl+X"
        _HotKeyName(247) = "Atl+Ctrl+Y"
        _HotKeyName(248) = "Atl+Ctrl+Z"

        ' The Atl+Shift group starts at 249 but has no digit entries, so 261-270 stay Nothing and
        ' the letters start at 271, where the layout places them.
        _HotKeyName(249) = "Atl+Shift+F1"
        _HotKeyName(250) = "Atl+Shift+F2"
        _HotKeyName(251) = "Atl+Shift+F3"
        _HotKeyName(252) = "Atl+Shift+F4"
        _HotKeyName(253) = "Atl+Shift+F5"
        _HotKeyName(254) = "Atl+Shift+F6"
        _HotKeyName(255) = "Atl+Shift+F7"
        _HotKeyName(256) = "Atl+Shift+F8"
        _HotKeyName(257) = "Atl+Shift+F9"
        _HotKeyName(258) = "Atl+Shift+F10"
        _HotKeyName(259) = "Atl+Shift+F11"
        _HotKeyName(260) = "Atl+Shift+F12"

        _HotKeyName(271) = "Atl+Shift+A"
        _HotKeyName(272) = "Atl+Shift+B"
        _HotKeyName(273) = "Atl+Shift+C"
        _HotKeyName(274) = "Atl+Shift+D"
        _HotKeyName(275) = "Atl+Shift+E"
        _HotKeyName(276) = "Atl+Shift+F"
        _HotKeyName(277) = "Atl+Shift+G"
        _HotKeyName(278) = "Atl+Shift+H"
        _HotKeyName(279) = "Atl+Shift+I"
        _HotKeyName(280) = "Atl+Shift+J"
        _HotKeyName(281) = "Atl+Shift+K"
        _HotKeyName(282) = "Atl+Shift+L"
        _HotKeyName(283) = "Atl+Shift+M"
        _HotKeyName(284) = "Atl+Shift+N"
        _HotKeyName(285) = "Atl+Shift+O"
        _HotKeyName(286) = "Atl+Shift+P"
        _HotKeyName(287) = "Atl+Shift+Q"
        _HotKeyName(288) = "Atl+Shift+R"
        _HotKeyName(289) = "Atl+Shift+S"
        _HotKeyName(290) = "Atl+Shift+T"
        _HotKeyName(291) = "Atl+Shift+U"
        _HotKeyName(292) = "Atl+Shift+V"
        _HotKeyName(293) = "Atl+Shift+W"
        _HotKeyName(294) = "Atl+Shift+X"
        _HotKeyName(295) = "Atl+Shift+Y"
        _HotKeyName(296) = "Atl+Shift+Z"

        ' The Shift+Ctrl group runs from 301 to Z at 348; the codes above it up to 400 have no
        ' name.
        _HotKeyName(301) = "Shift+Ctrl+F1"
        _HotKeyName(302) = "Shift+Ctrl+F2"
        _HotKeyName(303) = "Shift+Ctrl+F3"
        _HotKeyName(304) = "Shift+Ctrl+F4"
        _HotKeyName(305) = "Shift+Ctrl+F5"
        _HotKeyName(306) = "Shift+Ctrl+F6"
        _HotKeyName(307) = "Shift+Ctrl+F7"
        _HotKeyName(308) = "Shift+Ctrl+F8"
        _HotKeyName(309) = "Shift+Ctrl+F9"
        _HotKeyName(310) = "Shift+Ctrl+F10"
        _HotKeyName(311) = "Shift+Ctrl+F11"
        _HotKeyName(312) = "Shift+Ctrl+F12"

        _HotKeyName(313) = "Shift+Ctrl+0"
        _HotKeyName(314) = "Shift+Ctrl+1"
        _HotKeyName(315) = "Shift+Ctrl+2"
        _HotKeyName(316) = "Shift+Ctrl+3"
        _HotKeyName(317) = "Shift+Ctrl+4"
        _HotKeyName(318) = "Shift+Ctrl+5"
        _HotKeyName(319) = "Shift+Ctrl+6"
        _HotKeyName(320) = "Shift+Ctrl+7"
        _HotKeyName(321) = "Shift+Ctrl+8"
        _HotKeyName(322) = "Shift+Ctrl+9"
        _HotKeyName(323) = "Shift+Ctrl+A"
        _HotKeyName(324) = "Shift+Ctrl+B"
        _HotKeyName(325) = "Shift+Ctrl+C"
        _HotKeyName(326) = "Shift+Ctrl+D"
        _HotKeyName(327) = "Shift+Ctrl+E"
        _HotKeyName(328) = "Shift+Ctrl+F"
        _HotKeyName(329) = "Shift+Ctrl+G"
        _HotKeyName(330) = "Shift+Ctrl+H"
        _HotKeyName(331) = "Shift+Ctrl+I"
        _HotKeyName(332) = "Shift+Ctrl+J"
        _HotKeyName(333) = "Shift+Ctrl+K"
        _HotKeyName(334) = "Shift+Ctrl+L"
        _HotKeyName(335) = "Shift+Ctrl+M"
        _HotKeyName(336) = "Shift+Ctrl+N"
        _HotKeyName(337) = "Shift+Ctrl+O"
        _HotKeyName(338) = "Shift+Ctrl+P"
        _HotKeyName(339) = "Shift+Ctrl+Q"
        _HotKeyName(340) = "Shift+Ctrl+R"
        _HotKeyName(341) = "Shift+Ctrl+S"
        _HotKeyName(342) = "Shift+Ctrl+T"
        _HotKeyName(343) = "Shift+Ctrl+U"
        _HotKeyName(344) = "Shift+Ctrl+V"
        _HotKeyName(345) = "Shift+Ctrl+W"
        _HotKeyName(346) = "Shift+Ctrl+X"
        _HotKeyName(347) = "Shift+Ctrl+Y"
        _HotKeyName(348) = "Shift+Ctrl+Z"

    End Sub
End Module
