' Handles the reply to an asynchronous web service call for the wcMarketInfo control. It rejects
' empty or error replies, splits the rest on semicolons into a positional array, and copies its
' fields into the shared oMarketInfo object, computing index changes and up/unchanged/down
' percentages along the way. Fields 0 to 34 are parsed under the method's main Try, so a failure
' there abandons the rest of the update. Each later group of fields has its own Try with an empty
' Catch, so a short reply or a bad token ends only that group. Afterwards
' oMarketInfo.RefreshTextMatrix redraws the display, and the Finally block sets FlagGetWs,
' repaints PictureBox1 when bLoaded is set, and raises LoadComplete on every path.
Option Explicit On
Imports TorneRel.Libraries.WebService.wsRef
Imports VB = Microsoft.VisualBasic

Partial Public Class wcMarketInfo
    Inherits System.Windows.Forms.UserControl

#Region "Webservice"
    ''' <summary>
    ''' Completion handler for the proxy's ReturnValue call. It runs once per reply and writes into
    ''' oMarketInfo, which is shared with the rest of the control. Every path ends in the Finally
    ''' block, so callers waiting on FlagGetWs or LoadComplete are released whether or not parsing
    ''' succeeded.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Dim ssplit() As String = Nothing
        Dim strResult As String = ""
        Try
            ' Reading Result on a failed or cancelled asynchronous call throws. In that case
            ' the error is logged, and only the Finally steps run.
            strResult = e.Result
            ' InStr returns 0 when the text is absent, so each "<= 0" test means "not found". The
            ' "error" test lowercases the reply first, so any letter case is rejected. A rejected
            ' reply skips all parsing but still reaches RefreshTextMatrix and the Finally steps,
            ' so the display is redrawn with the values already held.
            If strResult <> "" AndAlso VB.InStr(strResult, "exception") <= 0 AndAlso VB.InStr(strResult.ToLower, "error") <= 0 Then
                ' The reply is one flat record whose meaning depends only on position. Inserting
                ' or removing a field at the source shifts every index used below.
                ssplit = strResult.Split(CChar(";"))
                ' When oMarketInfo is Nothing the split array is discarded and nothing is stored,
                ' but the Finally steps still run.
                If Not oMarketInfo Is Nothing Then
                    With oMarketInfo
                        ' Fields up to index 34 are read without any length check. A reply with
                        ' fewer fields raises IndexOutOfRangeException at the first missing index,
                        ' which goes to the outer Catch. Fields assigned before that point keep
                        ' their new values and RefreshTextMatrix is skipped.
                        .SETIndex = CDbl(ChkVal(ssplit(0)))
                        .SETChg = CDbl(ChkVal(ssplit(1)))
                        .SETPChg = CDbl(ChkVal(ssplit(2)))
                        ' The deal count sits at index 4, between accumulated value at 3 and
                        ' accumulated volume at 5.
                        .SETDeals = CDbl(ChkVal(ssplit(4)))
                        ' Value and volume are scaled down by 1000; for example, a token of
                        ' 45678000 becomes 45678. Here CDbl converts the raw token before ChkVal
                        ' sees it, so a non-numeric token at index 3 throws to the outer Catch
                        ' with fields 0 to 2 and 4 already updated.
                        .SETAccVal = CDbl(ChkVal(CStr(CDbl(ssplit(3)) / 1000)))
                        .SETAccVol = CDbl(ChkVal(CStr(CDbl(ssplit(5)) / 1000)))

                        ' Indexes 13 to 15 are not read. SET50 takes its index from 12 and its
                        ' previous close from 16.
                        .SET50Index = CDbl(ChkVal(ssplit(12)))
                        .SET50Prev = CDbl(ChkVal(ssplit(16)))
                        .SET50Chg = CDbl(ChkVal(CStr(.SET50Index - .SET50Prev)))
                        ' When the previous value is 0, the percentage is not recomputed and keeps
                        ' whatever value it held before this reply.
                        If .SET50Prev <> 0 Then
                            .SET50PChg = CDbl(ChkVal(CStr(.SET50Chg / .SET50Prev * 100)))
                        End If
                        .SET50High = CDbl(ChkVal(ssplit(17)))
                        .SET50Low = CDbl(ChkVal(ssplit(18)))

                        .SET100Index = CDbl(ChkVal(ssplit(19)))
                        .SET100Prev = CDbl(ChkVal(ssplit(20)))
                        ' SET100 uses index 19 and previous 20 in the same way as SET50, with high
                        ' at 21 and low at 22.
                        .SET100Chg = CDbl(ChkVal(CStr(.SET100Index - .SET100Prev)))
                        If .SET100Prev <> 0 Then
                            .SET100PChg = CDbl(ChkVal(CStr(.SET100Chg / .SET100Prev * 100)))
                        End If
                        .SET100High = CDbl(ChkVal(ssplit(21)))
                        .SET100Low = CDbl(ChkVal(ssplit(22)))

                        ' The main breadth counts arrive in the order up 9, down 10, unchanged 11.
                        ' The volume split at 6 to 8 follows the same order.
                        .SETUp = CDbl(ChkVal(ssplit(9)))
                        .SETDown = CDbl(ChkVal(ssplit(10)))
                        .SETNoChg = CDbl(ChkVal(ssplit(11)))
                        ' Each share is assigned whenever the total is non-zero, so a count that
                        ' drops to zero gives a percentage of 0. Example:
                        ' up 200, down 150, unchanged 50 gives 50, 37.5 and 12.5.
                        If .SETUp + .SETDown + .SETNoChg <> 0 Then
                            .SETPUp = CDbl(ChkVal(CStr(.SETUp * 100 / (.SETUp + .SETDown + .SETNoChg))))
                        End If
                        If .SETUp + .SETDown + .SETNoChg <> 0 Then
                            .SETPNoChg = CDbl(ChkVal(CStr(.SETNoChg * 100 / (.SETUp + .SETDown + .SETNoChg))))
                        End If
                        If .SETUp + .SETDown + .SETNoChg <> 0 Then
                            .SETPDown = CDbl(ChkVal(CStr(.SETDown * 100 / (.SETUp + .SETDown + .SETNoChg))))
                        End If
                        ' Volumes for advancing, declining and unchanged issues are scaled by 1000
                        ' like the accumulated totals.
                        .SETVolUp = CDbl(ChkVal(CStr(CDbl(ssplit(6)) / 1000)))
                        .SETVolDown = CDbl(ChkVal(CStr(CDbl(ssplit(7)) / 1000)))
                        .SETVolNoChg = CDbl(ChkVal(CStr(CDbl(ssplit(8)) / 1000)))

                        ' The MAI fields occupy 23 to 34. Index 23 is the index, 24 the change, 25
                        ' the percent change, 26 value, 27 deals, 28 volume, 29 to 31 the volume
                        ' split and 32 to 34 the counts.
                        .MAIIndex = CDbl(ChkVal(ssplit(23)))
                        .MAIChg = CDbl(ChkVal(ssplit(24)))
                        .MAIPChg = CDbl(ChkVal(ssplit(25)))
                        .MAIDeals = CDbl(ChkVal(ssplit(27)))
                        ' Unlike the neighbouring lines, this one passes the raw token through
                        ' ChkVal and divides the converted number, rather than dividing before
                        ' ChkVal.
                        .MAIAccVal = CDbl(ChkVal(ssplit(26))) / 1000
                        .MAIAccVol = CDbl(ChkVal(CStr(CDbl(ssplit(28)) / 1000)))
                        .MAIUp = CDbl(ChkVal(ssplit(32)))
                        ' Unchanged is read from 34 and down from 33, keeping the
                        ' up/down/unchanged order of 32 to 34. The volume lines below likewise
                        ' take unchanged from 31 and down from 30.
                        .MAINoChg = CDbl(ChkVal(ssplit(34)))
                        .MAIDown = CDbl(ChkVal(ssplit(33)))
                        ' The same zero-total guard as the main breadth percentages. For example,
                        ' MAI counts 40 up, 10 unchanged and 50 down give 40, 10 and 50 percent.
                        If .MAIUp + .MAINoChg + .MAIDown <> 0 Then
                            .MAIPUp = CDbl(ChkVal(CStr(.MAIUp * 100 / (.MAIUp + .MAINoChg + .MAIDown))))
                        End If
                        If .MAIUp + .MAINoChg + .MAIDown <> 0 Then
                            .MAIPNoChg = CDbl(ChkVal(CStr(.MAINoChg * 100 / (.MAIUp + .MAINoChg + .MAIDown))))
                        End If
                        If .MAIUp + .MAINoChg + .MAIDown <> 0 Then
                            .MAIPDown = CDbl(ChkVal(CStr(.MAIDown * 100 / (.MAIUp + .MAINoChg + .MAIDown))))
                        End If
                        .MAIVolUp = CDbl(ChkVal(CStr(CDbl(ssplit(29)) / 1000)))
                        .MAIVolNoChg = CDbl(ChkVal(CStr(CDbl(ssplit(31)) / 1000)))
                        .MAIVolDown = CDbl(ChkVal(CStr(CDbl(ssplit(30)) / 1000)))

                        ' The fields from index 35 on are optional: each group sits in its own Try
                        ' with an empty Catch. A reply of exactly 60 fields fills this group
                        ' completely, then the next group stops at index 60 without error. Fields
                        ' assigned before a failure inside a group keep their new values, and
                        ' later fields keep their old ones.
                        Try
                            ' Index 35 to 59 hold the previous/high/low values for SET, deals,
                            ' value and volume for SET50 and SET100, then previous/high/low for
                            ' MAI. After that come open, PE and PBV for SET, SET50, SET100 and MAI
                            ' in turn.
                            .SETPrev = CDbl(ChkVal(ssplit(35)))
                            .SETHigh = CDbl(ChkVal(ssplit(36)))
                            .SETLow = CDbl(ChkVal(ssplit(37)))
                            .SET50Deals = CDbl(ChkVal(ssplit(38)))
                            .SET50AccVal = CDbl(ChkVal(ssplit(39))) / 1000
                            .SET50AccVol = CDbl(ChkVal(ssplit(40))) / 1000
                            .SET100Deals = CDbl(ChkVal(ssplit(41)))
                            .SET100AccVal = CDbl(ChkVal(ssplit(42))) / 1000
                            .SET100AccVol = CDbl(ChkVal(ssplit(43))) / 1000
                            .MAIPrev = CDbl(ChkVal(ssplit(44)))
                            .MAIHigh = CDbl(ChkVal(ssplit(45)))
                            .MAILow = CDbl(ChkVal(ssplit(46)))
                            .SETOpen = CDbl(ChkVal(ssplit(47)))
                            .SETPE = CDbl(ChkVal(ssplit(48)))
                            .SETPBV = CDbl(ChkVal(ssplit(49)))
                            .SET50Open = CDbl(ChkVal(ssplit(50)))
                            .SET50PE = CDbl(ChkVal(ssplit(51)))
                            .SET50PBV = CDbl(ChkVal(ssplit(52)))
                            .SET100Open = CDbl(ChkVal(ssplit(53)))
                            .SET100PE = CDbl(ChkVal(ssplit(54)))
                            .SET100PBV = CDbl(ChkVal(ssplit(55)))
                            .MAIOpen = CDbl(ChkVal(ssplit(56)))
                            .MAIPE = CDbl(ChkVal(ssplit(57)))
                            .MAIPBV = CDbl(ChkVal(ssplit(58)))
                            ' The trading date at index 59 is parsed with CDate, which follows the
                            ' current culture, and then reformatted as dd/MM/yy. Because it is
                            ' last in this group, any failure earlier in the group leaves EndOfDay
                            ' unchanged.
                            EndOfDay = CDate(ssplit(59)).ToString("dd/MM/yy")
                        Catch ex As Exception
                        End Try
                        Try
                            ' These counts are converted with CDbl directly, without ChkVal, so an
                            ' empty or non-numeric token throws and ends the whole group,
                            ' including the SETHD and sSET fields below.
                            .SET50Up = CDbl(ssplit(60))
                            .SET50NoChg = CDbl(ssplit(61))
                            .SET50Down = CDbl(ssplit(62))
                            .SET50VolUp = CDbl(ChkVal(ssplit(63))) / 1000
                            .SET50VolNoChg = CDbl(ChkVal(ssplit(64))) / 1000
                            .SET50VolDown = CDbl(ChkVal(ssplit(65))) / 1000
                            ' The SET50 counts arrive as up 60, unchanged 61, down 62, a different
                            ' order from the main counts at 9 to 11. For example, 30, 5 and 15
                            ' give 60, 10 and 30 percent.
                            If .SET50Up + .SET50Down + .SET50NoChg <> 0 Then
                                .SET50PUp = CDbl(ChkVal(CStr(.SET50Up * 100 / (.SET50Up + .SET50Down + .SET50NoChg))))
                            End If
                            If .SET50Up + .SET50Down + .SET50NoChg <> 0 Then
                                .SET50PNoChg = CDbl(ChkVal(CStr(.SET50NoChg * 100 / (.SET50Up + .SET50Down + .SET50NoChg))))
                            End If
                            If .SET50Up + .SET50Down + .SET50NoChg <> 0 Then
                                .SET50PDown = CDbl(ChkVal(CStr(.SET50Down * 100 / (.SET50Up + .SET50Down + .SET50NoChg))))
                            End If

                            ' SET100 breadth occupies 66 to 71 in the same up, unchanged, down
                            ' order as SET50.
                            .SET100Up = CDbl(ssplit(66))
                            .SET100NoChg = CDbl(ssplit(67))
                            .SET100Down = CDbl(ssplit(68))
                            .SET100VolUp = CDbl(ChkVal(ssplit(69))) / 1000
                            .SET100VolNoChg = CDbl(ChkVal(ssplit(70))) / 1000
                            .SET100VolDown = CDbl(ChkVal(ssplit(71))) / 1000
                            If .SET100Up + .SET100Down + .SET100NoChg <> 0 Then
                                .SET100PUp = CDbl(ChkVal(CStr(.SET100Up * 100 / (.SET100Up + .SET100Down + .SET100NoChg))))
                            End If
                            If .SET100Up + .SET100Down + .SET100NoChg <> 0 Then
                                .SET100PNoChg = CDbl(ChkVal(CStr(.SET100NoChg * 100 / (.SET100Up + .SET100Down + .SET100NoChg))))
                            End If
                            If .SET100Up + .SET100Down + .SET100NoChg <> 0 Then
                                .SET100PDown = CDbl(ChkVal(CStr(.SET100Down * 100 / (.SET100Up + .SET100Down + .SET100NoChg))))
                            End If

                            ' From here on each index takes a block of 18 consecutive fields. The
                            ' order is index, change, percent change, previous, open, high, low,
                            ' PE, PBV, deals, value, volume, the up/unchanged/down counts, then
                            ' the up/unchanged/down volumes. SETHD uses 72 to 89.
                            .SETHDIndex = CDbl(ssplit(72))
                            .SETHDChg = CDbl(ssplit(73))
                            .SETHDPChg = CDbl(ssplit(74))
                            .SETHDPrev = CDbl(ssplit(75))
                            .SETHDOpen = CDbl(ssplit(76))
                            .SETHDHigh = CDbl(ssplit(77))
                            .SETHDLow = CDbl(ssplit(78))
                            .SETHDPE = CDbl(ssplit(79))
                            .SETHDPBV = CDbl(ssplit(80))
                            .SETHDDeals = CDbl(ssplit(81))
                            ' Only value, volume and the three volume fields go through ChkVal and
                            ' are divided by 1000. The other tokens in the block are converted
                            ' directly.
                            .SETHDAccVal = CDbl(ChkVal(ssplit(82))) / 1000
                            .SETHDAccVol = CDbl(ChkVal(ssplit(83))) / 1000
                            .SETHDUp = CDbl(ssplit(84))
                            .SETHDNoChg = CDbl(ssplit(85))
                            .SETHDDown = CDbl(ssplit(86))
                            .SETHDVolUp = CDbl(ChkVal(ssplit(87))) / 1000
                            .SETHDVolNoChg = CDbl(ChkVal(ssplit(88))) / 1000
                            .SETHDVolDown = CDbl(ChkVal(ssplit(89))) / 1000
                            ' The percentages are computed only after all three counts are read,
                            ' so a conversion failure above leaves the previous percentages in
                            ' place.
                            If .SETHDUp + .SETHDDown + .SETHDNoChg <> 0 Then
                                .SETHDPUp = CDbl(ChkVal(CStr(.SETHDUp * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg))))
                            End If
                            If .SETHDUp + .SETHDDown + .SETHDNoChg <> 0 Then
                                .SETHDPNoChg = CDbl(ChkVal(CStr(.SETHDNoChg * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg))))
                            End If
                            If .SETHDUp + .SETHDDown + .SETHDNoChg <> 0 Then
                                .SETHDPDown = CDbl(ChkVal(CStr(.SETHDDown * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg))))
                            End If

                            ' sSET uses the next 18-field block, 90 to 107, in the same layout as
                            ' SETHD.
                            .sSETIndex = CDbl(ssplit(90))
                            .sSETChg = CDbl(ssplit(91))
                            .sSETPChg = CDbl(ssplit(92))
                            .sSETPrev = CDbl(ssplit(93))
                            .sSETOpen = CDbl(ssplit(94))
                            .sSETHigh = CDbl(ssplit(95))
                            .sSETLow = CDbl(ssplit(96))
                            .sSETPE = CDbl(ssplit(97))
                            .sSETPBV = CDbl(ssplit(98))
                            .sSETDeals = CDbl(ssplit(99))
                            .sSETAccVal = CDbl(ChkVal(ssplit(100))) / 1000
                            .sSETAccVol = CDbl(ChkVal(ssplit(101))) / 1000
                            .sSETUp = CDbl(ssplit(102))
                            .sSETNoChg = CDbl(ssplit(103))
                            .sSETDown = CDbl(ssplit(104))
                            .sSETVolUp = CDbl(ChkVal(ssplit(105))) / 1000
                            .sSETVolNoChg = CDbl(ChkVal(ssplit(106))) / 1000
                            .sSETVolDown = CDbl(ChkVal(ssplit(107))) / 1000
                            If .sSETUp + .sSETDown + .sSETNoChg <> 0 Then
                                .sSETPUp = CDbl(ChkVal(CStr(.sSETUp * 100 / (.sSETUp + .sSETDown + .sSETNoChg))))
                            End If
                            If .sSETUp + .sSETDown + .sSETNoChg <> 0 Then
                                .sSETPNoChg = CDbl(ChkVal(CStr(.sSETNoChg * 100 / (.sSETUp + .sSETDown + .sSETNoChg))))
                            End If
                            If .sSETUp + .sSETDown + .sSETNoChg <> 0 Then
                                .sSETPDown = CDbl(ChkVal(CStr(.sSETDown * 100 / (.sSETUp + .sSETDown + .sSETNoChg))))
                            End If
                        Catch ex As Exception
                        End Try

                        ' SETCLMV (108 to 125) and SETTHSI (126 to 143) share one Try, so a
                        ' failure anywhere in SETCLMV also leaves SETTHSI unchanged.
                        Try
                            .SETCLMVIndex = CDbl(ssplit(108))
                            .SETCLMVChg = CDbl(ssplit(109))
                            .SETCLMVPChg = CDbl(ssplit(110))
                            .SETCLMVPrev = CDbl(ssplit(111))
                            .SETCLMVOpen = CDbl(ssplit(112))
                            .SETCLMVHigh = CDbl(ssplit(113))
                            .SETCLMVLow = CDbl(ssplit(114))
                            .SETCLMVPE = CDbl(ssplit(115))
                            .SETCLMVPBV = CDbl(ssplit(116))
                            .SETCLMVDeals = CDbl(ssplit(117))
                            .SETCLMVAccVal = CDbl(ChkVal(ssplit(118))) / 1000
                            .SETCLMVAccVol = CDbl(ChkVal(ssplit(119))) / 1000
                            .SETCLMVUp = CDbl(ssplit(120))
                            .SETCLMVNoChg = CDbl(ssplit(121))
                            .SETCLMVDown = CDbl(ssplit(122))
                            .SETCLMVVolUp = CDbl(ChkVal(ssplit(123))) / 1000
                            .SETCLMVVolNoChg = CDbl(ChkVal(ssplit(124))) / 1000
                            .SETCLMVVolDown = CDbl(ChkVal(ssplit(125))) / 1000
                            If .SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg <> 0 Then
                                .SETCLMVPUp = CDbl(ChkVal(CStr(.SETCLMVUp * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg))))
                            End If
                            If .SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg <> 0 Then
                                .SETCLMVPNoChg = CDbl(ChkVal(CStr(.SETCLMVNoChg * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg))))
                            End If
                            If .SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg <> 0 Then
                                .SETCLMVPDown = CDbl(ChkVal(CStr(.SETCLMVDown * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg))))
                            End If

                            ' SETTHSI uses the block 126 to 143 with the same 18-field layout.
                            .SETTHSIIndex = CDbl(ssplit(126))
                            .SETTHSIChg = CDbl(ssplit(127))
                            .SETTHSIPChg = CDbl(ssplit(128))
                            .SETTHSIPrev = CDbl(ssplit(129))
                            .SETTHSIOpen = CDbl(ssplit(130))
                            .SETTHSIHigh = CDbl(ssplit(131))
                            .SETTHSILow = CDbl(ssplit(132))
                            .SETTHSIPE = CDbl(ssplit(133))
                            .SETTHSIPBV = CDbl(ssplit(134))
                            .SETTHSIDeals = CDbl(ssplit(135))
                            .SETTHSIAccVal = CDbl(ChkVal(ssplit(136))) / 1000
                            .SETTHSIAccVol = CDbl(ChkVal(ssplit(137))) / 1000
                            .SETTHSIUp = CDbl(ssplit(138))
                            .SETTHSINoChg = CDbl(ssplit(139))
                            .SETTHSIDown = CDbl(ssplit(140))
                            .SETTHSIVolUp = CDbl(ChkVal(ssplit(141))) / 1000
                            .SETTHSIVolNoChg = CDbl(ChkVal(ssplit(142))) / 1000
                            .SETTHSIVolDown = CDbl(ChkVal(ssplit(143))) / 1000
                            If .SETTHSIUp + .SETTHSIDown + .SETTHSINoChg <> 0 Then
                                .SETTHSIPUp = CDbl(ChkVal(CStr(.SETTHSIUp * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg))))
                            End If
                            If .SETTHSIUp + .SETTHSIDown + .SETTHSINoChg <> 0 Then
                                .SETTHSIPNoChg = CDbl(ChkVal(CStr(.SETTHSINoChg * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg))))
                            End If
                            If .SETTHSIUp + .SETTHSIDown + .SETTHSINoChg <> 0 Then
                                .SETTHSIPDown = CDbl(ChkVal(CStr(.SETTHSIDown * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg))))
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            ' The SETWB block (144 to 161) is read only when bSupportSetWB is set;
                            ' otherwise its fields keep their previous values. No length test is
                            ' made, so a shorter reply ends the block through its Catch.
                            If bSupportSetWB Then
                                .SETWBIndex = CDbl(ssplit(144))
                                .SETWBChg = CDbl(ssplit(145))
                                .SETWBPChg = CDbl(ssplit(146))
                                .SETWBPrev = CDbl(ssplit(147))
                                .SETWBOpen = CDbl(ssplit(148))
                                .SETWBHigh = CDbl(ssplit(149))
                                .SETWBLow = CDbl(ssplit(150))
                                .SETWBPE = CDbl(ssplit(151))
                                .SETWBPBV = CDbl(ssplit(152))
                                .SETWBDeals = CDbl(ssplit(153))
                                .SETWBAccVal = CDbl(ChkVal(ssplit(154))) / 1000
                                .SETWBAccVol = CDbl(ChkVal(ssplit(155))) / 1000
                                .SETWBUp = CDbl(ssplit(156))
                                .SETWBNoChg = CDbl(ssplit(157))
                                .SETWBDown = CDbl(ssplit(158))
                                .SETWBVolUp = CDbl(ChkVal(ssplit(159))) / 1000
                                .SETWBVolNoChg = CDbl(ChkVal(ssplit(160))) / 1000
                                .SETWBVolDown = CDbl(ChkVal(ssplit(161))) / 1000
                                If .SETWBUp + .SETWBDown + .SETWBNoChg <> 0 Then
                                    .SETWBPUp = CDbl(ChkVal(CStr(.SETWBUp * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg))))
                                End If
                                If .SETWBUp + .SETWBDown + .SETWBNoChg <> 0 Then
                                    .SETWBPNoChg = CDbl(ChkVal(CStr(.SETWBNoChg * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg))))
                                End If
                                If .SETWBUp + .SETWBDown + .SETWBNoChg <> 0 Then
                                    .SETWBPDown = CDbl(ChkVal(CStr(.SETWBDown * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg))))
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' The length test guarantees only index 162. Indexes 163 to 179 still
                            ' depend on the Catch if the reply ends early. When IsSupportSET50FF
                            ' is off, the SET50FF fields are left untouched.
                            If IsSupportSET50FF AndAlso ssplit.Length >= 163 Then
                                .SET50FFIndex = CDbl(ssplit(162))
                                .SET50FFChg = CDbl(ssplit(163))
                                .SET50FFPChg = CDbl(ssplit(164))
                                .SET50FFPrev = CDbl(ssplit(165))
                                .SET50FFOpen = CDbl(ssplit(166))
                                .SET50FFHigh = CDbl(ssplit(167))
                                .SET50FFLow = CDbl(ssplit(168))
                                .SET50FFPE = CDbl(ssplit(169))
                                .SET50FFPBV = CDbl(ssplit(170))
                                .SET50FFDeals = CDbl(ssplit(171))
                                .SET50FFAccVal = CDbl(ChkVal(ssplit(172))) / 1000
                                .SET50FFAccVol = CDbl(ChkVal(ssplit(173))) / 1000
                                .SET50FFUp = CDbl(ssplit(174))
                                .SET50FFNoChg = CDbl(ssplit(175))
                                .SET50FFDown = CDbl(ssplit(176))

                                .SET50FFVolUp = CDbl(ChkVal(ssplit(177))) / 1000
                                .SET50FFVolNoChg = CDbl(ChkVal(ssplit(178))) / 1000
                                .SET50FFVolDown = CDbl(ChkVal(ssplit(179))) / 1000
                                ' The same zero-total guard applies. Counts of 0, 0 and 0 leave
                                ' all three SET50FF percentages at their previous values.
                                If .SET50FFUp + .SET50FFDown + .SET50FFNoChg <> 0 Then
                                    .SET50FFPUp = CDbl(ChkVal(CStr(.SET50FFUp * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg))))
                                End If
                                If .SET50FFUp + .SET50FFDown + .SET50FFNoChg <> 0 Then
                                    .SET50FFPNoChg = CDbl(ChkVal(CStr(.SET50FFNoChg * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg))))
                                End If
                                If .SET50FFUp + .SET50FFDown + .SET50FFNoChg <> 0 Then
                                    .SET50FFPDown = CDbl(ChkVal(CStr(.SET50FFDown * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg))))
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' SET100FF follows the SET50FF block at 180 to 197, with the same
                            ' 18-field layout. The test Length >= 181 guarantees only its first
                            ' index.
                            If IsSupportSET100FF AndAlso ssplit.Length >= 181 Then
                                .SET100FFIndex = CDbl(ssplit(180))
                                .SET100FFChg = CDbl(ssplit(181))
                                .SET100FFPChg = CDbl(ssplit(182))
                                .SET100FFPrev = CDbl(ssplit(183))
                                .SET100FFOpen = CDbl(ssplit(184))
                                .SET100FFHigh = CDbl(ssplit(185))
                                .SET100FFLow = CDbl(ssplit(186))
                                .SET100FFPE = CDbl(ssplit(187))
                                .SET100FFPBV = CDbl(ssplit(188))
                                .SET100FFDeals = CDbl(ssplit(189))
                                .SET100FFAccVal = CDbl(ChkVal(ssplit(190))) / 1000
                                .SET100FFAccVol = CDbl(ChkVal(ssplit(191))) / 1000
                                .SET100FFUp = CDbl(ssplit(192))
                                .SET100FFNoChg = CDbl(ssplit(193))
                                .SET100FFDown = CDbl(ssplit(194))

                                .SET100FFVolUp = CDbl(ChkVal(ssplit(195))) / 1000
                                .SET100FFVolNoChg = CDbl(ChkVal(ssplit(196))) / 1000
                                .SET100FFVolDown = CDbl(ChkVal(ssplit(197))) / 1000
                                If .SET100FFUp + .SET100FFDown + .SET100FFNoChg <> 0 Then
                                    .SET100FFPUp = CDbl(ChkVal(CStr(.SET100FFUp * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg))))
                                End If
                                If .SET100FFUp + .SET100FFDown + .SET100FFNoChg <> 0 Then
                                    .SET100FFPNoChg = CDbl(ChkVal(CStr(.SET100FFNoChg * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg))))
                                End If
                                If .SET100FFUp + .SET100FFDown + .SET100FFNoChg <> 0 Then
                                    .SET100FFPDown = CDbl(ChkVal(CStr(.SET100FFDown * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg))))
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End With
                End If
            End If
            ' This step runs whether or not the reply passed the filter at the top, as long as
            ' oMarketInfo exists. The control passes itself so RefreshTextMatrix can update its
            ' display.
            If Not oMarketInfo Is Nothing Then
                oMarketInfo.RefreshTextMatrix(Me)
            End If
        Catch ex As Exception
            ' The log entry is tagged with the declaring type's name so errors from this handler
            ' can be traced to this control.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' FlagGetWs is set on every path, including rejected and failed replies, so it signals
            ' that the call finished, not that it succeeded.
            FlagGetWs = True
            ' The picture box is repainted only after the control has finished loading, as tracked
            ' by bLoaded.
            If bLoaded Then PictureBox1.Refresh()
            ' LoadComplete is raised with two empty strings on success and failure alike.
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub
#End Region

End Class
