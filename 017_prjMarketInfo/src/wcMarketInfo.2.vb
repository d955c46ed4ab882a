' Handles one incoming index-summary update and copies it into the shared oMarketInfo state for
' display. DataInIS reads the update's values from oMsg and ignores anything whose type is not
' "A". It uses the field code to pick one of nine indices, then overwrites that index's level,
' change, volumes, deal count and up/unchanged/down counts. It then derives the previous level,
' the open, the high and low, and the up/unchanged/down shares in percent. It calls
' RefreshTextMatrix, and it flashes a grid cell through oGridlist when the level moved and Flash
' is set. Open, high and low persist in oMarketInfo between calls, so the results depend on the
' order in which updates arrive.
Imports TorneRel.Libraries.WebService
Imports WS = TorneRel.Libraries.WebService.clsWsUtils
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Reflection
Imports prjMarketInfo.mdlMains

Partial Public Class wcMarketInfo
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Text is only split to count its items; every stored value is read from oMsg, so oMsg must
    ''' already hold the fields of this same update when the method runs. Any exception is caught
    ''' and logged at the end, so a bad update never propagates to the caller.
    ''' </summary>
    Private Sub DataInIS(ByVal Text As String)
        Try
            ' temp receives the comma-separated parts of Text and tempV the semicolon-separated
            ' items of its second part; only the length of tempV is ever used.
            Dim temp(), tempV() As String
            Dim DataType As String, Field As String
            ' status holds the accumulated volume as returned by ChkVal and is used only as a
            ' flag: in an If, a Double of 0 is False and any other value, even a negative one, is
            ' True.
            Dim status As Double
            ' Holds the level from before this update, so the flash at the end of each branch can
            ' fire only on a real change.
            Dim OldIndex As Double

            DataType = oMsg.GetValue(Message.SET_IS.type)
            ' Because of this early exit, only type "A" updates reach the branches below; an
            ' update whose Field matches none of the nine codes falls through every ElseIf and
            ' changes nothing.
            If DataType <> "A" Then Exit Sub
            Field = oMsg.GetValue(Message.SET_IS.field)

            ' Read once, ahead of the branches and without the division by 1000 applied to the
            ' stored AccVol, so the same flag drives the open, high and low logic for whichever
            ' index the update is for.
            status = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol))

            ' Only one branch runs per call. Each branch writes only the fields of its own index
            ' and repeats the same steps; the branches differ in the field prefix and in the first
            ' argument passed to FlashActive.
            With oMarketInfo
                ' Field "95" updates the SET50 fields.
                If DataType = "A" AndAlso Field = "95" Then
                    ' Captured before the new level overwrites it; compared with the new level at
                    ' the end of the branch.
                    OldIndex = .SET50Index
                    .SET50Index = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SET50Chg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SET50PChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    ' Accumulated volume and value are stored divided by 1000, so 2,500,000 in the
                    ' update is kept as 2500; the deal count below is stored as received.
                    .SET50AccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SET50AccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SET50Deals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))

                    ' The up, unchanged and down counts are stored unscaled because the
                    ' percentages further down are ratios of these three.
                    .SET50Up = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SET50NoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SET50Down = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    ' ChkVal reads the raw value before it is scaled to thousands, so these
                    ' fields are checked in the same way as the fields above.
                    .SET50VolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SET50VolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SET50VolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' The previous level is derived, not read: Index 910.5 with Chg 2.5 gives 908,
                    ' and a negative change gives a previous level above the current one. It uses
                    ' the Index and Chg just stored, so it never depends on the high or low.
                    .SET50Prev = .SET50Index - .SET50Chg

                    ' If Text has no comma, temp(1) raises an exception. The Catch logs it; the
                    ' fields assigned above stay updated, but RefreshTextMatrix is not called for
                    ' this update.
                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    ' Open is latched. The first update with a nonzero status sets it to the
                    ' current level, and later updates keep it. An update with zero status resets
                    ' it to 0, so the next active update latches again. An Open of 0 therefore
                    ' means not yet set.
                    If status Then
                        If .SET50Open = 0 Then
                            .SET50Open = .SET50Index
                        End If
                    Else
                        .SET50Open = 0
                    End If

                    ' With 18 or fewer items in the second part of Text, the high and low are
                    ' tracked here from successive levels; with more items they are read from the
                    ' update's High and Low fields instead.
                    If tempV.Length <= 18 Then
                        If status Then
                            ' A Low of zero or below counts as unset, so the first active update
                            ' seeds it. Example: Low 0 and Index 900 give Low 900; a later Index
                            ' 895 lowers it to 895, while 905 leaves it. High starts from 0 and
                            ' rises to each new maximum.
                            If .SET50Index <= .SET50Low OrElse .SET50Low <= 0 Then
                                .SET50Low = .SET50Index
                            End If
                            If .SET50Index > .SET50High Then
                                .SET50High = .SET50Index
                            End If
                        Else
                            ' A zero status clears both extremes, so local tracking restarts with
                            ' the next active update.
                            .SET50Low = 0
                            .SET50High = 0
                        End If
                    Else
                        .SET50High = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SET50Low = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' Each share is computed only when its own count and the total are both
                    ' nonzero, so a zero total is never the divisor; otherwise the share is set to
                    ' 0. Example: Up 30, Down 50 and NoChg 20 give a total of 100, PUp 30, PNoChg
                    ' 20 and PDown 50.
                    If .SET50Up <> 0 AndAlso (.SET50Up + .SET50Down + .SET50NoChg) <> 0 Then
                        ' The quotient is turned into a string with CStr and passed back through
                        ' ChkVal, the same routine used on the update's raw fields.
                        .SET50PUp = ChkVal(CStr(.SET50Up * 100 / (.SET50Up + .SET50Down + .SET50NoChg)))
                    Else
                        .SET50PUp = 0
                    End If

                    If .SET50NoChg <> 0 AndAlso (.SET50Up + .SET50Down + .SET50NoChg) <> 0 Then
                        .SET50PNoChg = ChkVal(CStr(.SET50NoChg * 100 / (.SET50Up + .SET50Down + .SET50NoChg)))
                    Else
                        .SET50PNoChg = 0
                    End If

                    If .SET50Down <> 0 AndAlso (.SET50Up + .SET50Down + .SET50NoChg) <> 0 Then
                        .SET50PDown = ChkVal(CStr(.SET50Down * 100 / (.SET50Up + .SET50Down + .SET50NoChg)))
                    Else
                        .SET50PDown = 0
                    End If
                    ' Called only after every field of this index has been assigned, so all values
                    ' it can read from oMarketInfo for this index belong to this update.
                    .RefreshTextMatrix(Me)
                    ' The flash needs both a changed level and the Flash setting; an update that
                    ' changes only volumes or counts refreshes without flashing.
                    If OldIndex <> .SET50Index AndAlso Flash Then
                        Call oGridlist.FlashActive(16, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "90" Then
                    OldIndex = .SET100Index
                    .SET100Index = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SET100Chg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SET100PChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    ' Deals is read before the volumes here, unlike in the SET50 branch; each
                    ' assignment reads its own field from oMsg, so the order has no effect.
                    .SET100Deals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SET100AccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SET100AccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000

                    .SET100Up = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SET100NoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SET100Down = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    ' The up, unchanged and down volumes are divided by 1000 like AccVol, so all
                    ' four volume figures of this index share one unit.
                    .SET100VolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SET100VolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SET100VolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' Example: Index 2000 with Chg -15 gives Prev 2015.
                    .SET100Prev = .SET100Index - .SET100Chg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    If status Then
                        If .SET100Open = 0 Then
                            .SET100Open = .SET100Index
                        End If
                    Else
                        .SET100Open = 0
                    End If

                    ' The same 18-item test as in the other branches decides this. Here the
                    ' update's Low is assigned before its High, which changes nothing because both
                    ' come straight from oMsg.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SET100Index <= .SET100Low OrElse .SET100Low <= 0 Then
                                .SET100Low = .SET100Index
                            End If
                            If .SET100Index > .SET100High Then
                                .SET100High = .SET100Index
                            End If
                        Else
                            .SET100Low = 0
                            .SET100High = 0
                        End If
                    Else
                        .SET100Low = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                        .SET100High = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                    End If

                    ' Example: Up 3, Down 0, NoChg 0 give PUp 100, while PNoChg and PDown are set
                    ' to 0 by their Else parts because their own counts are zero.
                    If .SET100Up <> 0 AndAlso (.SET100Up + .SET100Down + .SET100NoChg) <> 0 Then
                        .SET100PUp = ChkVal(CStr(.SET100Up * 100 / (.SET100Up + .SET100Down + .SET100NoChg)))
                    Else
                        .SET100PUp = 0
                    End If

                    If .SET100NoChg <> 0 AndAlso (.SET100Up + .SET100Down + .SET100NoChg) <> 0 Then
                        .SET100PNoChg = ChkVal(CStr(.SET100NoChg * 100 / (.SET100Up + .SET100Down + .SET100NoChg)))
                    Else
                        .SET100PNoChg = 0
                    End If

                    If .SET100Down <> 0 AndAlso (.SET100Up + .SET100Down + .SET100NoChg) <> 0 Then
                        .SET100PDown = ChkVal(CStr(.SET100Down * 100 / (.SET100Up + .SET100Down + .SET100NoChg)))
                    Else
                        .SET100PDown = 0
                    End If
                    .RefreshTextMatrix(Me)

                    ' The second argument of FlashActive is 1 in every branch; only the first
                    ' argument distinguishes the indices.
                    If OldIndex <> .SET100Index AndAlso Flash Then
                        Call oGridlist.FlashActive(29, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "88" Then

                    OldIndex = .SETHDIndex
                    .SETHDIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SETHDChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SETHDPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    .SETHDAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SETHDAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SETHDDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SETHDUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SETHDNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SETHDDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    ' These volumes are kept in thousands but play no part in the percentages;
                    ' only the three counts above are used there.
                    .SETHDVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SETHDVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SETHDVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    .SETHDPrev = .SETHDIndex - .SETHDChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    ' Because Open is replaced only while it is 0, an active update whose level is
                    ' itself 0 leaves Open at 0, and the next active update latches it again.
                    If status Then
                        If .SETHDOpen = 0 Then
                            .SETHDOpen = .SETHDIndex
                        End If
                    Else
                        .SETHDOpen = 0
                    End If

                    ' When the update has more than 18 items, High and Low come from the update
                    ' even if status is zero, so the reset to 0 applies only to the locally
                    ' tracked extremes.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SETHDIndex <= .SETHDLow OrElse .SETHDLow <= 0 Then
                                .SETHDLow = .SETHDIndex
                            End If
                            If .SETHDIndex > .SETHDHigh Then
                                .SETHDHigh = .SETHDIndex
                            End If
                        Else
                            .SETHDLow = 0
                            .SETHDHigh = 0
                        End If
                    Else
                        .SETHDHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SETHDLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' Example: Up 1, Down 1 and NoChg 1 give a raw quotient of 33.333... for each
                    ' share; what is stored is whatever ChkVal returns for that string.
                    If .SETHDUp <> 0 AndAlso (.SETHDUp + .SETHDDown + .SETHDNoChg) <> 0 Then
                        .SETHDPUp = ChkVal(CStr(.SETHDUp * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg)))
                    Else
                        .SETHDPUp = 0
                    End If

                    If .SETHDNoChg <> 0 AndAlso (.SETHDUp + .SETHDDown + .SETHDNoChg) <> 0 Then
                        .SETHDPNoChg = ChkVal(CStr(.SETHDNoChg * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg)))
                    Else
                        .SETHDPNoChg = 0
                    End If

                    If .SETHDDown <> 0 AndAlso (.SETHDUp + .SETHDDown + .SETHDNoChg) <> 0 Then
                        .SETHDPDown = ChkVal(CStr(.SETHDDown * 100 / (.SETHDUp + .SETHDDown + .SETHDNoChg)))
                    Else
                        .SETHDPDown = 0
                    End If
                    .RefreshTextMatrix(Me)

                    If OldIndex <> .SETHDIndex AndAlso Flash Then
                        Call oGridlist.FlashActive(55, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "86" Then

                    OldIndex = .SETTHSIIndex
                    .SETTHSIIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SETTHSIChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SETTHSIPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    .SETTHSIAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SETTHSIAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SETTHSIDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SETTHSIUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SETTHSINoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SETTHSIDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))
                    .SETTHSIVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SETTHSIVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SETTHSIVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000
                    .SETTHSIPrev = .SETTHSIIndex - .SETTHSIChg

                    ' Text is split inside each branch, but only one branch runs per call, so the
                    ' split still happens once per update.
                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    If status Then
                        If .SETTHSIOpen = 0 Then
                            .SETTHSIOpen = .SETTHSIIndex
                        End If
                    Else
                        .SETTHSIOpen = 0
                    End If

                    ' Example: with 18 or fewer items, status nonzero, High 0 and Low 0, an Index
                    ' of 600 sets both High and Low to 600. A later 610 raises High to 610, and
                    ' 595 lowers Low to 595.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SETTHSIIndex <= .SETTHSILow OrElse .SETTHSILow <= 0 Then
                                .SETTHSILow = .SETTHSIIndex
                            End If
                            If .SETTHSIIndex > .SETTHSIHigh Then
                                .SETTHSIHigh = .SETTHSIIndex
                            End If
                        Else
                            .SETTHSILow = 0
                            .SETTHSIHigh = 0
                        End If
                    Else
                        .SETTHSIHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SETTHSILow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' The total is recomputed in every test and every division; it is the sum of
                    ' the three counts just stored, never a value read from the update.
                    If .SETTHSIUp <> 0 AndAlso (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg) <> 0 Then
                        .SETTHSIPUp = ChkVal(CStr(.SETTHSIUp * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg)))
                    Else
                        .SETTHSIPUp = 0
                    End If

                    If .SETTHSINoChg <> 0 AndAlso (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg) <> 0 Then
                        .SETTHSIPNoChg = ChkVal(CStr(.SETTHSINoChg * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg)))
                    Else
                        .SETTHSIPNoChg = 0
                    End If

                    If .SETTHSIDown <> 0 AndAlso (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg) <> 0 Then
                        .SETTHSIPDown = ChkVal(CStr(.SETTHSIDown * 100 / (.SETTHSIUp + .SETTHSIDown + .SETTHSINoChg)))
                    Else
                        .SETTHSIPDown = 0
                    End If
                    .RefreshTextMatrix(Me)
                    ' In this single-line If the flash also runs only when both conditions hold,
                    ' as in the block form used by the other branches.
                    If OldIndex <> .SETTHSIIndex AndAlso Flash Then Call oGridlist.FlashActive(94, 1)

                ElseIf DataType = "A" AndAlso Field = "87" Then
                    OldIndex = .SETCLMVIndex
                    .SETCLMVIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SETCLMVChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SETCLMVPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    .SETCLMVAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SETCLMVAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SETCLMVDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SETCLMVUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SETCLMVNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SETCLMVDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))
                    .SETCLMVVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SETCLMVVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SETCLMVVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000
                    .SETCLMVPrev = .SETCLMVIndex - .SETCLMVChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    ' Example: status nonzero, Open 0 and Index 750 set Open to 750. A later Index
                    ' 755 leaves Open at 750, and a following update with zero status sets Open
                    ' back to 0.
                    If status Then
                        If .SETCLMVOpen = 0 Then
                            .SETCLMVOpen = .SETCLMVIndex
                        End If
                    Else
                        .SETCLMVOpen = 0
                    End If

                    If tempV.Length <= 18 Then
                        If status Then
                            ' The test is <=, so a level equal to the stored Low just reassigns
                            ' the same value.
                            If .SETCLMVIndex <= .SETCLMVLow OrElse .SETCLMVLow <= 0 Then
                                .SETCLMVLow = .SETCLMVIndex
                            End If
                            If .SETCLMVIndex > .SETCLMVHigh Then
                                .SETCLMVHigh = .SETCLMVIndex
                            End If
                        Else
                            .SETCLMVLow = 0
                            .SETCLMVHigh = 0
                        End If
                    Else
                        .SETCLMVHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SETCLMVLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' The shares of one update add up to 100 only when all three counts are
                    ' nonzero or a zero count falls into its Else part; this holds for every
                    ' branch.
                    If .SETCLMVUp <> 0 AndAlso (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg) <> 0 Then
                        .SETCLMVPUp = ChkVal(CStr(.SETCLMVUp * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg)))
                    Else
                        .SETCLMVPUp = 0
                    End If

                    If .SETCLMVNoChg <> 0 AndAlso (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg) <> 0 Then
                        .SETCLMVPNoChg = ChkVal(CStr(.SETCLMVNoChg * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg)))
                    Else
                        .SETCLMVPNoChg = 0
                    End If

                    If .SETCLMVDown <> 0 AndAlso (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg) <> 0 Then
                        .SETCLMVPDown = ChkVal(CStr(.SETCLMVDown * 100 / (.SETCLMVUp + .SETCLMVDown + .SETCLMVNoChg)))
                    Else
                        .SETCLMVPDown = 0
                    End If
                    ' The refresh also runs when nothing visible changed, for example a repeated
                    ' update with identical values.
                    .RefreshTextMatrix(Me)
                    If OldIndex <> .SETCLMVIndex AndAlso Flash Then Call oGridlist.FlashActive(81, 1)

                ElseIf DataType = "A" AndAlso Field = "89" Then

                    OldIndex = .sSETIndex
                    .sSETIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .sSETChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .sSETPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    .sSETAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .sSETAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .sSETDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .sSETUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .sSETNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .sSETDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    .sSETVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .sSETVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .sSETVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' Prev is recomputed on every update from that update's Index and Chg, so it
                    ' follows any correction in Chg rather than being latched like Open.
                    .sSETPrev = .sSETIndex - .sSETChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    If status Then
                        If .sSETOpen = 0 Then
                            .sSETOpen = .sSETIndex
                        End If
                    Else
                        .sSETOpen = 0
                    End If

                    ' Outside the 18-item case, the High and Low read from the update replace the
                    ' stored ones outright, even when they are lower or higher than the stored
                    ' values.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .sSETIndex <= .sSETLow OrElse .sSETLow <= 0 Then
                                .sSETLow = .sSETIndex
                            End If
                            If .sSETIndex > .sSETHigh Then
                                .sSETHigh = .sSETIndex
                            End If
                        Else
                            .sSETLow = 0
                            .sSETHigh = 0
                        End If
                    Else
                        .sSETHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .sSETLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' If all three counts are zero, every test fails on its first condition and
                    ' all three shares become 0.
                    If .sSETUp <> 0 AndAlso (.sSETUp + .sSETDown + .sSETNoChg) <> 0 Then
                        .sSETPUp = ChkVal(CStr(.sSETUp * 100 / (.sSETUp + .sSETDown + .sSETNoChg)))
                    Else
                        .sSETPUp = 0
                    End If

                    If .sSETNoChg <> 0 AndAlso (.sSETUp + .sSETDown + .sSETNoChg) <> 0 Then
                        .sSETPNoChg = ChkVal(CStr(.sSETNoChg * 100 / (.sSETUp + .sSETDown + .sSETNoChg)))
                    Else
                        .sSETPNoChg = 0
                    End If

                    If .sSETDown <> 0 AndAlso (.sSETUp + .sSETDown + .sSETNoChg) <> 0 Then
                        .sSETPDown = ChkVal(CStr(.sSETDown * 100 / (.sSETUp + .sSETDown + .sSETNoChg)))
                    Else
                        .sSETPDown = 0
                    End If
                    .RefreshTextMatrix(Me)

                    ' OldIndex was taken from this same index before the update, so a change to
                    ' another index never triggers this flash.
                    If OldIndex <> .sSETIndex AndAlso Flash Then
                        Call oGridlist.FlashActive(68, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "85" Then

                    OldIndex = .SETWBIndex
                    .SETWBIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SETWBChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SETWBPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    .SETWBAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SETWBAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SETWBDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SETWBUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SETWBNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SETWBDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    .SETWBVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SETWBVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SETWBVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' Example: Index 1500.25 with Chg 0 gives Prev 1500.25, equal to the current
                    ' level.
                    .SETWBPrev = .SETWBIndex - .SETWBChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    ' Open is taken from the level of the first active update, not from a field of
                    ' the update itself.
                    If status Then
                        If .SETWBOpen = 0 Then
                            .SETWBOpen = .SETWBIndex
                        End If
                    Else
                        .SETWBOpen = 0
                    End If

                    ' Example: with 18 or fewer items and zero status, High and Low are both
                    ' cleared to 0 whatever the update's level is.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SETWBIndex <= .SETWBLow OrElse .SETWBLow <= 0 Then
                                .SETWBLow = .SETWBIndex
                            End If
                            If .SETWBIndex > .SETWBHigh Then
                                .SETWBHigh = .SETWBIndex
                            End If
                        Else
                            .SETWBLow = 0
                            .SETWBHigh = 0
                        End If
                    Else
                        .SETWBHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SETWBLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' Example: Up 4, Down 12 and NoChg 4 make a total of 20, giving PUp 20, PDown
                    ' 60 and PNoChg 20.
                    If .SETWBUp <> 0 AndAlso (.SETWBUp + .SETWBDown + .SETWBNoChg) <> 0 Then
                        .SETWBPUp = ChkVal(CStr(.SETWBUp * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg)))
                    Else
                        .SETWBPUp = 0
                    End If

                    If .SETWBNoChg <> 0 AndAlso (.SETWBUp + .SETWBDown + .SETWBNoChg) <> 0 Then
                        .SETWBPNoChg = ChkVal(CStr(.SETWBNoChg * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg)))
                    Else
                        .SETWBPNoChg = 0
                    End If

                    If .SETWBDown <> 0 AndAlso (.SETWBUp + .SETWBDown + .SETWBNoChg) <> 0 Then
                        .SETWBPDown = ChkVal(CStr(.SETWBDown * 100 / (.SETWBUp + .SETWBDown + .SETWBNoChg)))
                    Else
                        .SETWBPDown = 0
                    End If
                    .RefreshTextMatrix(Me)

                    If OldIndex <> .SETWBIndex AndAlso Flash Then
                        Call oGridlist.FlashActive(107, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "81" Then
                    OldIndex = .SET50FFIndex
                    .SET50FFIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SET50FFChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SET50FFPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    ' The division by 1000 applies to the value ChkVal returns, so a zero or
                    ' missing volume stays 0 after scaling.
                    .SET50FFAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SET50FFAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000
                    .SET50FFDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))

                    .SET50FFUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SET50FFNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SET50FFDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    .SET50FFVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SET50FFVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SET50FFVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' Because Prev is derived, a Chg of 0 makes Prev equal to the Index even on
                    ' the first update for this index.
                    .SET50FFPrev = .SET50FFIndex - .SET50FFChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    If status Then
                        If .SET50FFOpen = 0 Then
                            .SET50FFOpen = .SET50FFIndex
                        End If
                    Else
                        .SET50FFOpen = 0
                    End If

                    ' With more than 18 items, the extremes are copied from the update and are not
                    ' compared with the stored level, so the local tracking has no effect.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SET50FFIndex <= .SET50FFLow OrElse .SET50FFLow <= 0 Then
                                .SET50FFLow = .SET50FFIndex
                            End If
                            If .SET50FFIndex > .SET50FFHigh Then
                                .SET50FFHigh = .SET50FFIndex
                            End If
                        Else
                            .SET50FFLow = 0
                            .SET50FFHigh = 0
                        End If
                    Else
                        .SET50FFHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                        .SET50FFLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                    End If

                    ' Each share is computed independently from the same total, so changing one
                    ' count's test does not affect the other two shares.
                    If .SET50FFUp <> 0 AndAlso (.SET50FFUp + .SET50FFDown + .SET50FFNoChg) <> 0 Then
                        .SET50FFPUp = ChkVal(CStr(.SET50FFUp * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg)))
                    Else
                        .SET50FFPUp = 0
                    End If

                    If .SET50FFNoChg <> 0 AndAlso (.SET50FFUp + .SET50FFDown + .SET50FFNoChg) <> 0 Then
                        .SET50FFPNoChg = ChkVal(CStr(.SET50FFNoChg * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg)))
                    Else
                        .SET50FFPNoChg = 0
                    End If

                    If .SET50FFDown <> 0 AndAlso (.SET50FFUp + .SET50FFDown + .SET50FFNoChg) <> 0 Then
                        .SET50FFPDown = ChkVal(CStr(.SET50FFDown * 100 / (.SET50FFUp + .SET50FFDown + .SET50FFNoChg)))
                    Else
                        .SET50FFPDown = 0
                    End If
                    ' The refresh is inside the branch, so an update whose Field matches no branch
                    ' never refreshes the grid.
                    .RefreshTextMatrix(Me)
                    If OldIndex <> .SET50FFIndex AndAlso Flash Then
                        Call oGridlist.FlashActive(120, 1)
                    End If

                ElseIf DataType = "A" AndAlso Field = "80" Then

                    OldIndex = .SET100FFIndex
                    .SET100FFIndex = ChkVal(oMsg.GetValue(Message.SET_IS.Index))
                    .SET100FFChg = ChkVal(oMsg.GetValue(Message.SET_IS.Change))
                    .SET100FFPChg = ChkVal(oMsg.GetValue(Message.SET_IS.PrcntChange))
                    ' As in the SET100 branch, Deals is assigned before the volumes, with no
                    ' effect on the stored values.
                    .SET100FFDeals = ChkVal(oMsg.GetValue(Message.SET_IS.Transactions))
                    .SET100FFAccVol = ChkVal(oMsg.GetValue(Message.SET_IS.AccVol)) / 1000
                    .SET100FFAccVal = ChkVal(oMsg.GetValue(Message.SET_IS.AccValue)) / 1000

                    .SET100FFUp = ChkVal(oMsg.GetValue(Message.SET_IS.Up))
                    .SET100FFNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.NoChange))
                    .SET100FFDown = ChkVal(oMsg.GetValue(Message.SET_IS.Down))

                    .SET100FFVolUp = ChkVal(oMsg.GetValue(Message.SET_IS.VolUp)) / 1000
                    .SET100FFVolNoChg = ChkVal(oMsg.GetValue(Message.SET_IS.VolNoChange)) / 1000
                    .SET100FFVolDown = ChkVal(oMsg.GetValue(Message.SET_IS.VolDown)) / 1000

                    ' Example: Index 1980 with Chg 20 gives Prev 1960.
                    .SET100FFPrev = .SET100FFIndex - .SET100FFChg

                    temp = Split(Text, ",")
                    tempV = Split(temp(1), ";")

                    If status Then
                        If .SET100FFOpen = 0 Then
                            .SET100FFOpen = .SET100FFIndex
                        End If
                    Else
                        .SET100FFOpen = 0
                    End If

                    ' As in the SET100 branch, Low is assigned before High in the else part; both
                    ' come straight from the update.
                    If tempV.Length <= 18 Then
                        If status Then
                            If .SET100FFIndex <= .SET100FFLow OrElse .SET100FFLow <= 0 Then
                                .SET100FFLow = .SET100FFIndex
                            End If
                            If .SET100FFIndex > .SET100FFHigh Then
                                .SET100FFHigh = .SET100FFIndex
                            End If
                        Else
                            .SET100FFLow = 0
                            .SET100FFHigh = 0
                        End If
                    Else
                        .SET100FFLow = ChkVal(oMsg.GetValue(Message.SET_IS.Low))
                        .SET100FFHigh = ChkVal(oMsg.GetValue(Message.SET_IS.High))
                    End If

                    ' Example: Up 0, Down 5 and NoChg 5 give PUp 0 through the Else part, while
                    ' PNoChg and PDown are each 50.
                    If .SET100FFUp <> 0 AndAlso (.SET100FFUp + .SET100FFDown + .SET100FFNoChg) <> 0 Then
                        .SET100FFPUp = ChkVal(CStr(.SET100FFUp * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg)))
                    Else
                        .SET100FFPUp = 0
                    End If

                    If .SET100FFNoChg <> 0 AndAlso (.SET100FFUp + .SET100FFDown + .SET100FFNoChg) <> 0 Then
                        .SET100FFPNoChg = ChkVal(CStr(.SET100FFNoChg * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg)))
                    Else
                        .SET100FFPNoChg = 0
                    End If

                    If .SET100FFDown <> 0 AndAlso (.SET100FFUp + .SET100FFDown + .SET100FFNoChg) <> 0 Then
                        .SET100FFPDown = ChkVal(CStr(.SET100FFDown * 100 / (.SET100FFUp + .SET100FFDown + .SET100FFNoChg)))
                    Else
                        .SET100FFPDown = 0
                    End If
                    .RefreshTextMatrix(Me)
                    ' As in the other branches, the flash comes after the refresh, so it applies
                    ' to a grid that already shows the new level.
                    If OldIndex <> .SET100FFIndex AndAlso Flash Then
                        Call oGridlist.FlashActive(133, 1)
                    End If
                End If

            End With
        Catch ex As Exception
            ' The exception is logged with the name of the type declaring this method and is then
            ' swallowed; fields already written to oMarketInfo before the failure keep their new
            ' values.
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
