Imports TorneRel.Libraries

''' <summary>
''' Holds one set of figures per market index and writes them into a wcMarketInfo grid. Every index
''' takes a 13-row block laid out the same way. With the block's first row as b, row b holds Index,
''' Chg and PChg in columns 1 to 3. Row b+2 holds Prev, Open and High, and row b+4 holds Low, PE and
''' PBV. Row b+6 holds Deals, AccVal and AccVol. Rows b+8 to b+10 hold the Up, NoChg and Down counts
''' in column 1 and the matching volumes in column 3.
''' </summary>
Public Class clsMarketInfo

    ''' <summary>
    ''' SET figures, shown in the block that starts at grid row 3. Index, Chg and PChg go to row 3,
    ''' and Deals, AccVal and AccVol go to row 9. Every field starts at 0, so before any setter runs
    ''' the grid shows 0.00 for prices and N/A for counts.
    ''' </summary>
    Private dblSETIndex As Double = 0
    ''' <summary>
    ''' Signed change of the SET level. RefreshTextMatrix compares it with 0 to colour both (3,1)
    ''' and (3,2), then writes it to (3,2) with the pattern #,##0.00, so a value of -12.5 appears as
    ''' "-12.50".
    ''' </summary>
    Private dblSETChg As Double = 0
    ''' <summary>
    ''' Percent change of the SET level, written to (3,3). It goes through its own comparison with
    ''' 0, so a value whose sign differs from dblSETChg gives column 3 a different colour from
    ''' columns 1 and 2 of row 3.
    ''' </summary>
    Private dblSETPChg As Double = 0
    ''' <summary>
    ''' Deal count for SET, written to (9,1) in VolumeColor with the pattern #,##0. Being a Double,
    ''' it can hold a fraction that the text rounds away while the stored value keeps it.
    ''' </summary>
    Private dblSETDeals As Double = 0
    ''' <summary>
    ''' Traded value for SET, written to (9,2) with two decimals. It is the one cell of row 9
    ''' coloured with ValueColor rather than VolumeColor.
    ''' </summary>
    Private dblSETAccVal As Double = 0
    ''' <summary>
    ''' Traded volume for SET, written to (9,3) with #,##0. It has no zero test, so 0 shows as "0",
    ''' unlike the counts and volumes in rows 11 to 13.
    ''' </summary>
    Private dblSETAccVol As Double = 0

    ''' <summary>
    ''' SET50 figures, shown in the block that starts at row 16. Its Open, PE, PBV, Deals, AccVal,
    ''' AccVol and counts are declared further down.
    ''' </summary>
    Private dblSET50Index As Double = 0
    ''' <summary>
    ''' SET50 change. Compared with 0, it sets the colour of both (16,1) and (16,2), and its text
    ''' goes to (16,2).
    ''' </summary>
    Private dblSET50Chg As Double = 0
    ''' <summary>
    ''' SET50 percent change, coloured by its own comparison with 0 and written alone to (16,3).
    ''' </summary>
    Private dblSET50PChg As Double = 0
    ''' <summary>
    ''' Base that SET50Open, SET50High and SET50Low are each compared against, passed as the first
    ''' argument of GetCompareColor. Its own cell (18,1) takes PrevColor. It has no zero test, so
    ''' with a Prev of 0 and a High of 1000 the High is compared against 0.
    ''' </summary>
    Private dblSET50Prev As Double = 0
    ''' <summary>
    ''' Written to (18,3). At 0 the cell is coloured NoChgColor but still reads "0.00", because the
    ''' text is formatted with no zero test.
    ''' </summary>
    Private dblSET50High As Double = 0
    ''' <summary>
    ''' Written to (20,1), the first cell of the ratio row rather than beside High. At 0 it also
    ''' gets NoChgColor while the text reads "0.00".
    ''' </summary>
    Private dblSET50Low As Double = 0

    ''' <summary>
    ''' SET100 figures, shown in the block that starts at row 29. Its Open, PE, PBV, Deals, AccVal,
    ''' AccVol and counts are declared further down.
    ''' </summary>
    Private dblSET100Index As Double = 0
    ''' <summary>
    ''' SET100 change. Its comparison with 0 colours (29,1) and (29,2), and its text goes to (29,2).
    ''' </summary>
    Private dblSET100Chg As Double = 0
    ''' <summary>
    ''' SET100 percent change, with its own colour comparison and the cell (29,3) to itself.
    ''' </summary>
    Private dblSET100PChg As Double = 0
    ''' <summary>
    ''' Base for the SET100 Open, High and Low colours. It is written to (31,1), which takes
    ''' PrevColor whatever the value.
    ''' </summary>
    Private dblSET100Prev As Double = 0
    ''' <summary>
    ''' Written to (31,3). With SET100Prev at 1000 and this at 1010, the colour comes from comparing
    ''' 1010 against 1000; at 0 it is NoChgColor.
    ''' </summary>
    Private dblSET100High As Double = 0
    ''' <summary>
    ''' Written to (33,1) under the same zero rule as the High.
    ''' </summary>
    Private dblSET100Low As Double = 0

    ''' <summary>
    ''' SET advance, unchanged and decline figures. Up, NoChg and Down are written to rows 11 to 13
    ''' in column 1, and the Vol fields to the same rows in column 3. A value of 0 in any of the six
    ''' shown fields is displayed as N/A, not as 0.
    ''' </summary>
    Private dblSETUp As Double = 0
    ''' <summary>
    ''' SET unchanged count, written to (12,1) in NoChgColor. The N/A test is an exact match, so 0.4
    ''' passes it and #,##0 then rounds the text to "0".
    ''' </summary>
    Private dblSETNoChg As Double = 0
    ''' <summary>
    ''' SET decline count, written to (13,1) in DownColor with the same exact-zero test.
    ''' </summary>
    Private dblSETDown As Double = 0
    Private dblSETPUp As Double = 0
    Private dblSETPNoChg As Double = 0
    Private dblSETPDown As Double = 0
    ''' <summary>
    ''' SET volume for the up row, written to (11,3) in UpColor. A NaN value is not equal to 0, so
    ''' it is formatted rather than replaced by N/A.
    ''' </summary>
    Private dblSETVolUp As Double = 0
    ''' <summary>
    ''' SET volume for the unchanged row, written to (12,3) in NoChgColor.
    ''' </summary>
    Private dblSETVolNoChg As Double = 0
    ''' <summary>
    ''' SET volume for the down row, written to (13,3) in DownColor.
    ''' </summary>
    Private dblSETVolDown As Double = 0

    ''' <summary>
    ''' MAI figures, shown in the block that starts at row 42. Prev, High, Low, Open, PE and PBV for
    ''' MAI are declared further down.
    ''' </summary>
    Private dblMAIIndex As Double = 0
    ''' <summary>
    ''' MAI change. Compared with 0, it colours both (42,1) and (42,2).
    ''' </summary>
    Private dblMAIChg As Double = 0
    ''' <summary>
    ''' MAI percent change, coloured by its own comparison with 0 and written to (42,3).
    ''' </summary>
    Private dblMAIPChg As Double = 0
    ''' <summary>
    ''' MAI deal count, written to (48,1) with #,##0 in VolumeColor.
    ''' </summary>
    Private dblMAIDeals As Double = 0
    ''' <summary>
    ''' MAI traded value, written to (48,2) with two decimals in ValueColor.
    ''' </summary>
    Private dblMAIAccVal As Double = 0
    ''' <summary>
    ''' MAI traded volume, written to (48,3) with no decimals in VolumeColor.
    ''' </summary>
    Private dblMAIAccVol As Double = 0

    ''' <summary>
    ''' MAI counts go to rows 50 to 52. Unlike every other index, RefreshTextMatrix always formats
    ''' these, so a zero shows as "0" and never as N/A.
    ''' </summary>
    Private dblMAIUp As Double = 0
    ''' <summary>
    ''' MAI unchanged count, written to (51,1) in NoChgColor with #,##0.
    ''' </summary>
    Private dblMAINoChg As Double = 0
    ''' <summary>
    ''' MAI decline count, written to (52,1) in DownColor.
    ''' </summary>
    Private dblMAIDown As Double = 0
    Private dblMAIPUp As Double = 0
    Private dblMAIPNoChg As Double = 0
    Private dblMAIPDown As Double = 0
    ''' <summary>
    ''' MAI up volume, written to (50,3) with #,##0, so 12345.6 is rounded to 12346 before the group
    ''' separator is inserted.
    ''' </summary>
    Private dblMAIVolUp As Double = 0
    ''' <summary>
    ''' MAI unchanged volume, written to (51,3).
    ''' </summary>
    Private dblMAIVolNoChg As Double = 0
    ''' <summary>
    ''' MAI down volume, written to (52,3).
    ''' </summary>
    Private dblMAIVolDown As Double = 0

    ''' <summary>
    ''' SET previous close, high and low. Prev is the base that Open, High and Low are coloured
    ''' against. A High or Low of 0 is treated as no trade yet and gets the neutral colour.
    ''' </summary>
    Private dblSETPrev As Double = 0
    ''' <summary>
    ''' SET high, shown at (5,3). GetCompareColor receives dblSETPrev first and this value second.
    ''' </summary>
    Private dblSETHigh As Double = 0
    ''' <summary>
    ''' SET low, shown at (7,1) and tested for 0 before any comparison is made.
    ''' </summary>
    Private dblSETLow As Double = 0

    ''' <summary>
    ''' MAI previous close, high and low, shown in rows 44 and 46. The same zero rule for High and
    ''' Low applies as for SET.
    ''' </summary>
    Private dblMAIPrev As Double = 0
    ''' <summary>
    ''' MAI high, shown at (44,3). Its colour is worked out before PrevColor is applied to (44,1).
    ''' </summary>
    Private dblMAIHigh As Double = 0
    ''' <summary>
    ''' MAI low, shown at (46,1) and compared against dblMAIPrev unless it is 0.
    ''' </summary>
    Private dblMAILow As Double = 0

    ''' <summary>
    ''' SET50 totals, shown in row 22 as deals, value and volume. Deals and volume are shown with no
    ''' decimals and value with two.
    ''' </summary>
    Private dblSET50Deals As Double = 0
    ''' <summary>
    ''' SET50 traded value, shown at (22,2) in ValueColor.
    ''' </summary>
    Private dblSET50AccVal As Double = 0
    ''' <summary>
    ''' SET50 traded volume, shown at (22,3) in VolumeColor.
    ''' </summary>
    Private dblSET50AccVol As Double = 0

    ''' <summary>
    ''' SET100 totals, shown in row 35 as deals, value and volume.
    ''' </summary>
    Private dblSET100Deals As Double = 0
    ''' <summary>
    ''' SET100 traded value, shown at (35,2) with two decimals.
    ''' </summary>
    Private dblSET100AccVal As Double = 0
    ''' <summary>
    ''' SET100 traded volume, shown at (35,3) with no decimals.
    ''' </summary>
    Private dblSET100AccVol As Double = 0

    ''' <summary>
    ''' SET open and ratios. Open goes to row 5 column 2, and PE and PBV go to row 7 columns 2 and
    ''' 3. An Open of 0 gets the neutral colour instead of a comparison with Prev.
    ''' </summary>
    Private dblSETOpen As Double = 0
    ''' <summary>
    ''' SET PE ratio, shown at (7,2) in ValueColor. There is no zero rule for ratios, so 0 reads
    ''' "0.00".
    ''' </summary>
    Private dblSETPE As Double = 0
    ''' <summary>
    ''' SET PBV ratio, shown at (7,3), coloured and formatted the same way as PE.
    ''' </summary>
    Private dblSETPBV As Double = 0

    ''' <summary>
    ''' SET50 open and ratios, shown in row 18 column 2 and row 20 columns 2 and 3.
    ''' </summary>
    Private dblSET50Open As Double = 0
    ''' <summary>
    ''' SET50 PE, shown at (20,2).
    ''' </summary>
    Private dblSET50PE As Double = 0
    ''' <summary>
    ''' SET50 PBV, shown at (20,3).
    ''' </summary>
    Private dblSET50PBV As Double = 0

    ''' <summary>
    ''' SET100 open and ratios, shown in row 31 column 2 and row 33 columns 2 and 3.
    ''' </summary>
    Private dblSET100Open As Double = 0
    ''' <summary>
    ''' SET100 PE, shown at (33,2).
    ''' </summary>
    Private dblSET100PE As Double = 0
    ''' <summary>
    ''' SET100 PBV, shown at (33,3).
    ''' </summary>
    Private dblSET100PBV As Double = 0

    ''' <summary>
    ''' MAI open and ratios, shown in row 44 column 2 and row 46 columns 2 and 3.
    ''' </summary>
    Private dblMAIOpen As Double = 0
    ''' <summary>
    ''' MAI PE, shown at (46,2).
    ''' </summary>
    Private dblMAIPE As Double = 0
    ''' <summary>
    ''' MAI PBV, shown at (46,3).
    ''' </summary>
    Private dblMAIPBV As Double = 0

    ''' <summary>
    ''' SETHD figures, shown in the block that starts at row 55. All of its values are written with
    ''' FormatNumber, not with Format, so grouping and negative style follow the regional defaults.
    ''' </summary>
    Private dblSETHDIndex As Double = 0
    ''' <summary>
    ''' SETHD change. Its comparison with 0 colours (55,1) and (55,2), and its text goes to (55,2)
    ''' with two decimals.
    ''' </summary>
    Private dblSETHDChg As Double = 0
    ''' <summary>
    ''' SETHD percent change, shown at (55,3) with its own colour comparison.
    ''' </summary>
    Private dblSETHDPChg As Double = 0
    ''' <summary>
    ''' SETHD previous close, shown at (57,1) and used as the base for this block's Open, High and
    ''' Low colours.
    ''' </summary>
    Private dblSETHDPrev As Double = 0
    ''' <summary>
    ''' SETHD open, shown at (57,2) and coloured NoChgColor when it is exactly 0.
    ''' </summary>
    Private dblSETHDOpen As Double = 0
    ''' <summary>
    ''' SETHD high, shown at (57,3).
    ''' </summary>
    Private dblSETHDHigh As Double = 0
    ''' <summary>
    ''' SETHD low, shown at (59,1).
    ''' </summary>
    Private dblSETHDLow As Double = 0
    ''' <summary>
    ''' SETHD PE, shown at (59,2) in ValueColor.
    ''' </summary>
    Private dblSETHDPE As Double = 0
    ''' <summary>
    ''' SETHD PBV, shown at (59,3) in ValueColor.
    ''' </summary>
    Private dblSETHDPBV As Double = 0
    ''' <summary>
    ''' SETHD deal count, shown at (61,1) and formatted by FormatNumber with no decimals.
    ''' </summary>
    Private dblSETHDDeals As Double = 0
    ''' <summary>
    ''' SETHD traded volume. Although it is declared before the value, it is written to (61,3),
    ''' after the value in (61,2).
    ''' </summary>
    Private dblSETHDAccVol As Double = 0
    ''' <summary>
    ''' SETHD traded value, shown at (61,2) with two decimals.
    ''' </summary>
    Private dblSETHDAccVal As Double = 0
    ''' <summary>
    ''' SETHD up count, shown at (63,1); an exact 0 becomes N/A.
    ''' </summary>
    Private dblSETHDUp As Double = 0
    ''' <summary>
    ''' SETHD unchanged count, shown at (64,1).
    ''' </summary>
    Private dblSETHDNoChg As Double = 0
    ''' <summary>
    ''' SETHD down count, shown at (65,1).
    ''' </summary>
    Private dblSETHDDown As Double = 0
    Private dblSETHDPUp As Double = 0
    Private dblSETHDPNoChg As Double = 0
    Private dblSETHDPDown As Double = 0
    ''' <summary>
    ''' SETHD up volume, shown at (63,3).
    ''' </summary>
    Private dblSETHDVolUp As Double = 0
    ''' <summary>
    ''' SETHD unchanged volume, shown at (64,3).
    ''' </summary>
    Private dblSETHDVolNoChg As Double = 0
    ''' <summary>
    ''' SETHD down volume, shown at (65,3).
    ''' </summary>
    Private dblSETHDVolDown As Double = 0

    ''' <summary>
    ''' sSET figures, shown in the block that starts at row 68. The lower-case s is part of the name
    ''' and must stay in both the field and the property.
    ''' </summary>
    Private dblsSETIndex As Double = 0
    ''' <summary>
    ''' sSET change. It colours (68,1) and (68,2) and is written to (68,2).
    ''' </summary>
    Private dblsSETChg As Double = 0
    ''' <summary>
    ''' sSET percent change, shown at (68,3).
    ''' </summary>
    Private dblsSETPChg As Double = 0
    ''' <summary>
    ''' sSET previous close, shown at (70,1) and used as the base for this block's Open, High and
    ''' Low colours.
    ''' </summary>
    Private dblsSETPrev As Double = 0
    ''' <summary>
    ''' sSET open, shown at (70,2).
    ''' </summary>
    Private dblsSETOpen As Double = 0
    ''' <summary>
    ''' sSET high, shown at (70,3).
    ''' </summary>
    Private dblsSETHigh As Double = 0
    ''' <summary>
    ''' sSET low, shown at (72,1).
    ''' </summary>
    Private dblsSETLow As Double = 0
    ''' <summary>
    ''' sSET PE, shown at (72,2).
    ''' </summary>
    Private dblsSETPE As Double = 0
    ''' <summary>
    ''' sSET PBV, shown at (72,3).
    ''' </summary>
    Private dblsSETPBV As Double = 0
    ''' <summary>
    ''' sSET deal count, shown at (74,1).
    ''' </summary>
    Private dblsSETDeals As Double = 0
    ''' <summary>
    ''' sSET traded volume, shown in column 3 of row 74 even though it is declared before the value.
    ''' </summary>
    Private dblsSETAccVol As Double = 0
    ''' <summary>
    ''' sSET traded value, shown at (74,2).
    ''' </summary>
    Private dblsSETAccVal As Double = 0
    ''' <summary>
    ''' sSET up count, shown at (76,1).
    ''' </summary>
    Private dblsSETUp As Double = 0
    ''' <summary>
    ''' sSET down count. It is declared before NoChg, but it goes to the last count row, (78,1).
    ''' </summary>
    Private dblsSETDown As Double = 0
    ''' <summary>
    ''' sSET unchanged count, shown at (77,1), between Up and Down on screen.
    ''' </summary>
    Private dblsSETNoChg As Double = 0
    Private dblsSETPUp As Double = 0
    Private dblsSETPDown As Double = 0
    Private dblsSETPNoChg As Double = 0
    ''' <summary>
    ''' sSET up volume, shown at (76,3).
    ''' </summary>
    Private dblsSETVolUp As Double = 0
    ''' <summary>
    ''' sSET down volume, shown at (78,3).
    ''' </summary>
    Private dblsSETVolDown As Double = 0
    ''' <summary>
    ''' sSET unchanged volume, shown at (77,3).
    ''' </summary>
    Private dblsSETVolNoChg As Double = 0

    ''' <summary>
    ''' SETCLMV figures, shown in the block that starts at row 81.
    ''' </summary>
    Private dblSETCLMVIndex As Double = 0
    ''' <summary>
    ''' SETCLMV change. It colours (81,1) and (81,2) and is written to (81,2).
    ''' </summary>
    Private dblSETCLMVChg As Double = 0
    ''' <summary>
    ''' SETCLMV percent change, shown at (81,3).
    ''' </summary>
    Private dblSETCLMVPChg As Double = 0
    ''' <summary>
    ''' SETCLMV previous close, shown at (83,1) and used as the base of this block's price colours.
    ''' </summary>
    Private dblSETCLMVPrev As Double = 0
    ''' <summary>
    ''' SETCLMV open, shown at (83,2).
    ''' </summary>
    Private dblSETCLMVOpen As Double = 0
    ''' <summary>
    ''' SETCLMV high, shown at (83,3).
    ''' </summary>
    Private dblSETCLMVHigh As Double = 0
    ''' <summary>
    ''' SETCLMV low, shown at (85,1).
    ''' </summary>
    Private dblSETCLMVLow As Double = 0
    ''' <summary>
    ''' SETCLMV PE, shown at (85,2).
    ''' </summary>
    Private dblSETCLMVPE As Double = 0
    ''' <summary>
    ''' SETCLMV PBV, shown at (85,3).
    ''' </summary>
    Private dblSETCLMVPBV As Double = 0
    ''' <summary>
    ''' SETCLMV deal count, shown at (87,1).
    ''' </summary>
    Private dblSETCLMVDeals As Double = 0
    ''' <summary>
    ''' SETCLMV traded volume, shown at (87,3).
    ''' </summary>
    Private dblSETCLMVAccVol As Double = 0
    ''' <summary>
    ''' SETCLMV traded value, shown at (87,2).
    ''' </summary>
    Private dblSETCLMVAccVal As Double = 0
    ''' <summary>
    ''' SETCLMV up count, shown at (89,1).
    ''' </summary>
    Private dblSETCLMVUp As Double = 0
    ''' <summary>
    ''' SETCLMV down count, shown at (91,1), the last row of the block.
    ''' </summary>
    Private dblSETCLMVDown As Double = 0
    ''' <summary>
    ''' SETCLMV unchanged count, shown at (90,1).
    ''' </summary>
    Private dblSETCLMVNoChg As Double = 0
    Private dblSETCLMVPUp As Double = 0
    Private dblSETCLMVPDown As Double = 0
    Private dblSETCLMVPNoChg As Double = 0
    ''' <summary>
    ''' SETCLMV up volume, shown at (89,3).
    ''' </summary>
    Private dblSETCLMVVolUp As Double = 0
    ''' <summary>
    ''' SETCLMV down volume, shown at (91,3).
    ''' </summary>
    Private dblSETCLMVVolDown As Double = 0
    ''' <summary>
    ''' SETCLMV unchanged volume, shown at (90,3).
    ''' </summary>
    Private dblSETCLMVVolNoChg As Double = 0

    ''' <summary>
    ''' SETTHSI figures, shown in the block that starts at row 94.
    ''' </summary>
    Private dblSETTHSIIndex As Double = 0
    ''' <summary>
    ''' SETTHSI change. It colours (94,1) and (94,2) and is written to (94,2).
    ''' </summary>
    Private dblSETTHSIChg As Double = 0
    ''' <summary>
    ''' SETTHSI percent change, shown at (94,3).
    ''' </summary>
    Private dblSETTHSIPChg As Double = 0
    ''' <summary>
    ''' SETTHSI previous close, shown at (96,1) and used as the base of this block's price colours.
    ''' </summary>
    Private dblSETTHSIPrev As Double = 0
    ''' <summary>
    ''' SETTHSI open, shown at (96,2).
    ''' </summary>
    Private dblSETTHSIOpen As Double = 0
    ''' <summary>
    ''' SETTHSI high, shown at (96,3).
    ''' </summary>
    Private dblSETTHSIHigh As Double = 0
    ''' <summary>
    ''' SETTHSI low, shown at (98,1).
    ''' </summary>
    Private dblSETTHSILow As Double = 0
    ''' <summary>
    ''' SETTHSI PE, shown at (98,2).
    ''' </summary>
    Private dblSETTHSIPE As Double = 0
    ''' <summary>
    ''' SETTHSI PBV, shown at (98,3).
    ''' </summary>
    Private dblSETTHSIPBV As Double = 0
    ''' <summary>
    ''' SETTHSI deal count, shown at (100,1).
    ''' </summary>
    Private dblSETTHSIDeals As Double = 0
    ''' <summary>
    ''' SETTHSI traded volume, shown at (100,3).
    ''' </summary>
    Private dblSETTHSIAccVol As Double = 0
    ''' <summary>
    ''' SETTHSI traded value, shown at (100,2).
    ''' </summary>
    Private dblSETTHSIAccVal As Double = 0
    ''' <summary>
    ''' SETTHSI up count, shown at (102,1).
    ''' </summary>
    Private dblSETTHSIUp As Double = 0
    ''' <summary>
    ''' SETTHSI down count, shown at (104,1).
    ''' </summary>
    Private dblSETTHSIDown As Double = 0
    ''' <summary>
    ''' SETTHSI unchanged count, shown at (103,1).
    ''' </summary>
    Private dblSETTHSINoChg As Double = 0
    Private dblSETTHSIPUp As Double = 0
    Private dblSETTHSIPDown As Double = 0
    Private dblSETTHSIPNoChg As Double = 0
    ''' <summary>
    ''' SETTHSI up volume, shown at (102,3).
    ''' </summary>
    Private dblSETTHSIVolUp As Double = 0
    ''' <summary>
    ''' SETTHSI down volume, shown at (104,3).
    ''' </summary>
    Private dblSETTHSIVolDown As Double = 0
    ''' <summary>
    ''' SETTHSI unchanged volume, shown at (103,3).
    ''' </summary>
    Private dblSETTHSIVolNoChg As Double = 0

    ''' <summary>
    ''' SETWB figures, shown in the block that starts at row 107. They are written only when the
    ''' grid's bSupportSetWB is true; otherwise these values are kept but never displayed.
    ''' </summary>
    Private dblSETWBIndex As Double = 0
    ''' <summary>
    ''' SETWB change. When drawn, it colours (107,1) and (107,2) and is written to (107,2).
    ''' </summary>
    Private dblSETWBChg As Double = 0
    ''' <summary>
    ''' SETWB percent change, shown at (107,3).
    ''' </summary>
    Private dblSETWBPChg As Double = 0
    ''' <summary>
    ''' SETWB previous close, shown at (109,1) and used as the base of this block's price colours.
    ''' </summary>
    Private dblSETWBPrev As Double = 0
    ''' <summary>
    ''' SETWB open, shown at (109,2).
    ''' </summary>
    Private dblSETWBOpen As Double = 0
    ''' <summary>
    ''' SETWB high, shown at (109,3).
    ''' </summary>
    Private dblSETWBHigh As Double = 0
    ''' <summary>
    ''' SETWB low, shown at (111,1).
    ''' </summary>
    Private dblSETWBLow As Double = 0
    ''' <summary>
    ''' SETWB PE, shown at (111,2).
    ''' </summary>
    Private dblSETWBPE As Double = 0
    ''' <summary>
    ''' SETWB PBV, shown at (111,3).
    ''' </summary>
    Private dblSETWBPBV As Double = 0
    ''' <summary>
    ''' SETWB deal count, shown at (113,1).
    ''' </summary>
    Private dblSETWBDeals As Double = 0
    ''' <summary>
    ''' SETWB traded volume, shown at (113,3).
    ''' </summary>
    Private dblSETWBAccVol As Double = 0
    ''' <summary>
    ''' SETWB traded value, shown at (113,2).
    ''' </summary>
    Private dblSETWBAccVal As Double = 0
    ''' <summary>
    ''' SETWB up count, shown at (115,1).
    ''' </summary>
    Private dblSETWBUp As Double = 0
    ''' <summary>
    ''' SETWB down count, shown at (117,1).
    ''' </summary>
    Private dblSETWBDown As Double = 0
    ''' <summary>
    ''' SETWB unchanged count, shown at (116,1).
    ''' </summary>
    Private dblSETWBNoChg As Double = 0
    Private dblSETWBPUp As Double = 0
    Private dblSETWBPDown As Double = 0
    Private dblSETWBPNoChg As Double = 0
    ''' <summary>
    ''' SETWB up volume, shown at (115,3).
    ''' </summary>
    Private dblSETWBVolUp As Double = 0
    ''' <summary>
    ''' SETWB down volume, shown at (117,3).
    ''' </summary>
    Private dblSETWBVolDown As Double = 0
    ''' <summary>
    ''' SETWB unchanged volume, shown at (116,3).
    ''' </summary>
    Private dblSETWBVolNoChg As Double = 0

    ''' <summary>
    ''' SET50 advance, unchanged and decline figures, shown in rows 24 to 26. Counts go in column 1
    ''' and volumes in column 3, with N/A shown for a zero.
    ''' </summary>
    Private dblSET50Up As Double = 0
    ''' <summary>
    ''' SET50 unchanged count, shown at (25,1) in NoChgColor.
    ''' </summary>
    Private dblSET50NoChg As Double = 0
    ''' <summary>
    ''' SET50 down count, shown at (26,1) in DownColor.
    ''' </summary>
    Private dblSET50Down As Double = 0
    Private dblSET50PUp As Double = 0
    Private dblSET50PNoChg As Double = 0
    Private dblSET50PDown As Double = 0
    ''' <summary>
    ''' SET50 up volume, shown at (24,3) in UpColor.
    ''' </summary>
    Private dblSET50VolUp As Double = 0
    ''' <summary>
    ''' SET50 unchanged volume, shown at (25,3).
    ''' </summary>
    Private dblSET50VolNoChg As Double = 0
    ''' <summary>
    ''' SET50 down volume, shown at (26,3).
    ''' </summary>
    Private dblSET50VolDown As Double = 0

    ''' <summary>
    ''' SET100 advance, unchanged and decline figures, shown in rows 37 to 39. A zero is shown as
    ''' N/A.
    ''' </summary>
    Private dblSET100Up As Double = 0
    ''' <summary>
    ''' SET100 unchanged count, shown at (38,1).
    ''' </summary>
    Private dblSET100NoChg As Double = 0
    ''' <summary>
    ''' SET100 down count, shown at (39,1).
    ''' </summary>
    Private dblSET100Down As Double = 0
    Private dblSET100PUp As Double = 0
    Private dblSET100PNoChg As Double = 0
    Private dblSET100PDown As Double = 0
    ''' <summary>
    ''' SET100 up volume, shown at (37,3).
    ''' </summary>
    Private dblSET100VolUp As Double = 0
    ''' <summary>
    ''' SET100 unchanged volume, shown at (38,3).
    ''' </summary>
    Private dblSET100VolNoChg As Double = 0
    ''' <summary>
    ''' SET100 down volume, shown at (39,3).
    ''' </summary>
    Private dblSET100VolDown As Double = 0

    ''' <summary>
    ''' SET50FF figures, shown in the block that starts at row 120. They are written only when
    ''' bIsSupportSET50FF is true.
    ''' </summary>
    Private dblSET50FFIndex As Double = 0
    ''' <summary>
    ''' SET50FF change. When drawn, it colours (120,1) and (120,2) and is written to (120,2).
    ''' </summary>
    Private dblSET50FFChg As Double = 0
    ''' <summary>
    ''' SET50FF percent change, shown at (120,3).
    ''' </summary>
    Private dblSET50FFPChg As Double = 0
    ''' <summary>
    ''' SET50FF previous close, shown at (122,1) and used as the base of this block's price colours.
    ''' </summary>
    Private dblSET50FFPrev As Double = 0
    ''' <summary>
    ''' SET50FF open, shown at (122,2).
    ''' </summary>
    Private dblSET50FFOpen As Double = 0
    ''' <summary>
    ''' SET50FF high, shown at (122,3).
    ''' </summary>
    Private dblSET50FFHigh As Double = 0
    ''' <summary>
    ''' SET50FF low, shown at (124,1).
    ''' </summary>
    Private dblSET50FFLow As Double = 0
    ''' <summary>
    ''' SET50FF PE, shown at (124,2).
    ''' </summary>
    Private dblSET50FFPE As Double = 0
    ''' <summary>
    ''' SET50FF PBV, shown at (124,3).
    ''' </summary>
    Private dblSET50FFPBV As Double = 0
    ''' <summary>
    ''' SET50FF deal count, shown at (126,1).
    ''' </summary>
    Private dblSET50FFDeals As Double = 0
    ''' <summary>
    ''' SET50FF traded volume, shown at (126,3).
    ''' </summary>
    Private dblSET50FFAccVol As Double = 0
    ''' <summary>
    ''' SET50FF traded value, shown at (126,2).
    ''' </summary>
    Private dblSET50FFAccVal As Double = 0
    ''' <summary>
    ''' SET50FF up count, shown at (128,1).
    ''' </summary>
    Private dblSET50FFUp As Double = 0
    ''' <summary>
    ''' SET50FF down count, shown at (130,1).
    ''' </summary>
    Private dblSET50FFDown As Double = 0
    ''' <summary>
    ''' SET50FF unchanged count, shown at (129,1).
    ''' </summary>
    Private dblSET50FFNoChg As Double = 0
    Private dblSET50FFPUp As Double = 0
    Private dblSET50FFPDown As Double = 0
    Private dblSET50FFPNoChg As Double = 0
    ''' <summary>
    ''' SET50FF up volume, shown at (128,3).
    ''' </summary>
    Private dblSET50FFVolUp As Double = 0
    ''' <summary>
    ''' SET50FF down volume, shown at (130,3).
    ''' </summary>
    Private dblSET50FFVolDown As Double = 0
    ''' <summary>
    ''' SET50FF unchanged volume, shown at (129,3).
    ''' </summary>
    Private dblSET50FFVolNoChg As Double = 0

    ''' <summary>
    ''' SET100FF figures, shown in the block that starts at row 133. They are written only when
    ''' bIsSupportSET100FF is true.
    ''' </summary>
    Private dblSET100FFIndex As Double = 0
    ''' <summary>
    ''' SET100FF change. When drawn, it colours (133,1) and (133,2) and is written to (133,2).
    ''' </summary>
    Private dblSET100FFChg As Double = 0
    ''' <summary>
    ''' SET100FF percent change, shown at (133,3).
    ''' </summary>
    Private dblSET100FFPChg As Double = 0
    ''' <summary>
    ''' SET100FF previous close, shown at (135,1) and used as the base of this block's price
    ''' colours.
    ''' </summary>
    Private dblSET100FFPrev As Double = 0
    ''' <summary>
    ''' SET100FF open, shown at (135,2).
    ''' </summary>
    Private dblSET100FFOpen As Double = 0
    ''' <summary>
    ''' SET100FF high, shown at (135,3).
    ''' </summary>
    Private dblSET100FFHigh As Double = 0
    ''' <summary>
    ''' SET100FF low, shown at (137,1).
    ''' </summary>
    Private dblSET100FFLow As Double = 0
    ''' <summary>
    ''' SET100FF PE, shown at (137,2).
    ''' </summary>
    Private dblSET100FFPE As Double = 0
    ''' <summary>
    ''' SET100FF PBV, shown at (137,3).
    ''' </summary>
    Private dblSET100FFPBV As Double = 0
    ''' <summary>
    ''' SET100FF deal count, shown at (139,1).
    ''' </summary>
    Private dblSET100FFDeals As Double = 0
    ''' <summary>
    ''' SET100FF traded volume, shown at (139,3).
    ''' </summary>
    Private dblSET100FFAccVol As Double = 0
    ''' <summary>
    ''' SET100FF traded value, shown at (139,2).
    ''' </summary>
    Private dblSET100FFAccVal As Double = 0
    ''' <summary>
    ''' SET100FF up count, shown at (141,1).
    ''' </summary>
    Private dblSET100FFUp As Double = 0
    ''' <summary>
    ''' SET100FF down count, shown at (143,1).
    ''' </summary>
    Private dblSET100FFDown As Double = 0
    ''' <summary>
    ''' SET100FF unchanged count, shown at (142,1).
    ''' </summary>
    Private dblSET100FFNoChg As Double = 0
    Private dblSET100FFPUp As Double = 0
    Private dblSET100FFPDown As Double = 0
    Private dblSET100FFPNoChg As Double = 0
    ''' <summary>
    ''' SET100FF up volume, shown at (141,3).
    ''' </summary>
    Private dblSET100FFVolUp As Double = 0
    ''' <summary>
    ''' SET100FF down volume, shown at (143,3).
    ''' </summary>
    Private dblSET100FFVolDown As Double = 0
    ''' <summary>
    ''' SET100FF unchanged volume, shown at (142,3).
    ''' </summary>
    Private dblSET100FFVolNoChg As Double = 0

    ''' <summary>
    ''' All properties in this class are plain pass-throughs to their fields, with no range or sign
    ''' checks. Setting a value does not repaint anything; the grid changes only when
    ''' RefreshTextMatrix runs. A caller that has no figure should leave or set 0, because the
    ''' display logic reads 0 as "no figure" for Open, High, Low and the counts.
    ''' </summary>
    Public Property SETWBIndex() As Double
        Get
            ' Assigning to the property's own name inside Get sets the value the getter returns,
            ' so reading the property has no side effect.
            SETWBIndex = dblSETWBIndex
        End Get
        Set(ByVal Value As Double)
            ' The value is stored unchanged. For example, 845.2 stored here is written as "845.20"
            ' to (107,1) by the next refresh that draws the SETWB block.
            dblSETWBIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' RefreshTextMatrix reads this twice: once for the colour shared by (107,1) and (107,2), and
    ''' once for the text in (107,2).
    ''' </summary>
    Public Property SETWBChg() As Double
        Get
            SETWBChg = dblSETWBChg
        End Get
        Set(ByVal Value As Double)
            dblSETWBChg = Value
        End Set
    End Property

    ''' <summary>
    ''' RefreshTextMatrix reads this for the colour and the text of (107,3).
    ''' </summary>
    Public Property SETWBPChg() As Double
        Get
            SETWBPChg = dblSETWBPChg
        End Get
        Set(ByVal Value As Double)
            dblSETWBPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' RefreshTextMatrix reads this as the base of three colour comparisons and for the text of
    ''' (109,1).
    ''' </summary>
    Public Property SETWBPrev() As Double
        Get
            SETWBPrev = dblSETWBPrev
        End Get
        Set(ByVal Value As Double)
            dblSETWBPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 skips the comparison with SETWBPrev and colours (109,2) with NoChgColor,
    ''' although the text still reads "0.00".
    ''' </summary>
    Public Property SETWBOpen() As Double
        Get
            SETWBOpen = dblSETWBOpen
        End Get
        Set(ByVal Value As Double)
            dblSETWBOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the colour and the text of (109,3).
    ''' </summary>
    Public Property SETWBHigh() As Double
        Get
            SETWBHigh = dblSETWBHigh
        End Get
        Set(ByVal Value As Double)
            dblSETWBHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the colour and the text of (111,1).
    ''' </summary>
    Public Property SETWBLow() As Double
        Get
            SETWBLow = dblSETWBLow
        End Get
        Set(ByVal Value As Double)
            dblSETWBLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (111,2), which is coloured with ValueColor whatever the value.
    ''' </summary>
    Public Property SETWBPE() As Double
        Get
            SETWBPE = dblSETWBPE
        End Get
        Set(ByVal Value As Double)
            dblSETWBPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (111,3).
    ''' </summary>
    Public Property SETWBPBV() As Double
        Get
            SETWBPBV = dblSETWBPBV
        End Get
        Set(ByVal Value As Double)
            dblSETWBPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (113,1), formatted by FormatNumber with no decimals, so 1234.6 is rounded to 1235.
    ''' </summary>
    Public Property SETWBDeals() As Double
        Get
            SETWBDeals = dblSETWBDeals
        End Get
        Set(ByVal Value As Double)
            dblSETWBDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (113,3), the third cell of the totals row.
    ''' </summary>
    Public Property SETWBAccVol() As Double
        Get
            SETWBAccVol = dblSETWBAccVol
        End Get
        Set(ByVal Value As Double)
            dblSETWBAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (113,2) with two decimals.
    ''' </summary>
    Public Property SETWBAccVal() As Double
        Get
            SETWBAccVal = dblSETWBAccVal
        End Get
        Set(ByVal Value As Double)
            dblSETWBAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (115,1); an exact 0 is written as N/A.
    ''' </summary>
    Public Property SETWBUp() As Double
        Get
            SETWBUp = dblSETWBUp
        End Get
        Set(ByVal Value As Double)
            dblSETWBUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (117,1), the last count row of the SETWB block.
    ''' </summary>
    Public Property SETWBDown() As Double
        Get
            SETWBDown = dblSETWBDown
        End Get
        Set(ByVal Value As Double)
            dblSETWBDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (116,1), the middle count row.
    ''' </summary>
    Public Property SETWBNoChg() As Double
        Get
            SETWBNoChg = dblSETWBNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETWBNoChg = Value
        End Set
    End Property
    Public Property SETWBPUp() As Double
        Get
            SETWBPUp = dblSETWBPUp
        End Get
        Set(ByVal Value As Double)
            dblSETWBPUp = Value
        End Set
    End Property
    Public Property SETWBPDown() As Double
        Get
            SETWBPDown = dblSETWBPDown
        End Get
        Set(ByVal Value As Double)
            dblSETWBPDown = Value
        End Set
    End Property
    Public Property SETWBPNoChg() As Double
        Get
            SETWBPNoChg = dblSETWBPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETWBPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (115,3).
    ''' </summary>
    Public Property SETWBVolUp() As Double
        Get
            SETWBVolUp = dblSETWBVolUp
        End Get
        Set(ByVal Value As Double)
            dblSETWBVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (117,3).
    ''' </summary>
    Public Property SETWBVolDown() As Double
        Get
            SETWBVolDown = dblSETWBVolDown
        End Get
        Set(ByVal Value As Double)
            dblSETWBVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (116,3).
    ''' </summary>
    Public Property SETWBVolNoChg() As Double
        Get
            SETWBVolNoChg = dblSETWBVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETWBVolNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' SETTHSI pass-through properties. They are read only by the row 94 block of
    ''' RefreshTextMatrix.
    ''' </summary>
    Public Property SETTHSIIndex() As Double
        Get
            ' Returns the stored field; reading it does not touch the grid.
            SETTHSIIndex = dblSETTHSIIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores the value for the (94,1) cell; the grid shows it after the next refresh.
            dblSETTHSIIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (94,1) and (94,2) and for the text of (94,2).
    ''' </summary>
    Public Property SETTHSIChg() As Double
        Get
            SETTHSIChg = dblSETTHSIChg
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (94,3).
    ''' </summary>
    Public Property SETTHSIPChg() As Double
        Get
            SETTHSIPChg = dblSETTHSIPChg
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SETTHSI Open, High and Low comparisons; its text goes to (96,1).
    ''' </summary>
    Public Property SETTHSIPrev() As Double
        Get
            SETTHSIPrev = dblSETTHSIPrev
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (96,2). With SETTHSIPrev at 500 and this at 503, the colour comes from comparing 503
    ''' against 500.
    ''' </summary>
    Public Property SETTHSIOpen() As Double
        Get
            SETTHSIOpen = dblSETTHSIOpen
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (96,3); 0 gives NoChgColor.
    ''' </summary>
    Public Property SETTHSIHigh() As Double
        Get
            SETTHSIHigh = dblSETTHSIHigh
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (98,1); 0 gives NoChgColor.
    ''' </summary>
    Public Property SETTHSILow() As Double
        Get
            SETTHSILow = dblSETTHSILow
        End Get
        Set(ByVal Value As Double)
            dblSETTHSILow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (98,2).
    ''' </summary>
    Public Property SETTHSIPE() As Double
        Get
            SETTHSIPE = dblSETTHSIPE
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (98,3).
    ''' </summary>
    Public Property SETTHSIPBV() As Double
        Get
            SETTHSIPBV = dblSETTHSIPBV
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (100,1) with no decimals.
    ''' </summary>
    Public Property SETTHSIDeals() As Double
        Get
            SETTHSIDeals = dblSETTHSIDeals
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (100,3) with no decimals.
    ''' </summary>
    Public Property SETTHSIAccVol() As Double
        Get
            SETTHSIAccVol = dblSETTHSIAccVol
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (100,2) with two decimals.
    ''' </summary>
    Public Property SETTHSIAccVal() As Double
        Get
            SETTHSIAccVal = dblSETTHSIAccVal
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (102,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETTHSIUp() As Double
        Get
            SETTHSIUp = dblSETTHSIUp
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (104,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETTHSIDown() As Double
        Get
            SETTHSIDown = dblSETTHSIDown
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (103,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETTHSINoChg() As Double
        Get
            SETTHSINoChg = dblSETTHSINoChg
        End Get
        Set(ByVal Value As Double)
            dblSETTHSINoChg = Value
        End Set
    End Property
    Public Property SETTHSIPUp() As Double
        Get
            SETTHSIPUp = dblSETTHSIPUp
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPUp = Value
        End Set
    End Property
    Public Property SETTHSIPDown() As Double
        Get
            SETTHSIPDown = dblSETTHSIPDown
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPDown = Value
        End Set
    End Property
    Public Property SETTHSIPNoChg() As Double
        Get
            SETTHSIPNoChg = dblSETTHSIPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (102,3).
    ''' </summary>
    Public Property SETTHSIVolUp() As Double
        Get
            SETTHSIVolUp = dblSETTHSIVolUp
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (104,3).
    ''' </summary>
    Public Property SETTHSIVolDown() As Double
        Get
            SETTHSIVolDown = dblSETTHSIVolDown
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (103,3).
    ''' </summary>
    Public Property SETTHSIVolNoChg() As Double
        Get
            SETTHSIVolNoChg = dblSETTHSIVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETTHSIVolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' SETCLMV pass-through properties. They are read only by the row 81 block of
    ''' RefreshTextMatrix.
    ''' </summary>
    Public Property SETCLMVIndex() As Double
        Get
            ' Returns the stored field as is.
            SETCLMVIndex = dblSETCLMVIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores the level written to (81,1) with two decimals; 1021.456 would be shown as
            ' "1,021.46" under a culture that groups with commas.
            dblSETCLMVIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (81,1) and (81,2) and for the text of (81,2).
    ''' </summary>
    Public Property SETCLMVChg() As Double
        Get
            SETCLMVChg = dblSETCLMVChg
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (81,3).
    ''' </summary>
    Public Property SETCLMVPChg() As Double
        Get
            SETCLMVPChg = dblSETCLMVPChg
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SETCLMV price colours; its text goes to (83,1).
    ''' </summary>
    Public Property SETCLMVPrev() As Double
        Get
            SETCLMVPrev = dblSETCLMVPrev
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (83,2); 0 gives NoChgColor instead of a comparison.
    ''' </summary>
    Public Property SETCLMVOpen() As Double
        Get
            SETCLMVOpen = dblSETCLMVOpen
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (83,3).
    ''' </summary>
    Public Property SETCLMVHigh() As Double
        Get
            SETCLMVHigh = dblSETCLMVHigh
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (85,1).
    ''' </summary>
    Public Property SETCLMVLow() As Double
        Get
            SETCLMVLow = dblSETCLMVLow
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (85,2).
    ''' </summary>
    Public Property SETCLMVPE() As Double
        Get
            SETCLMVPE = dblSETCLMVPE
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (85,3).
    ''' </summary>
    Public Property SETCLMVPBV() As Double
        Get
            SETCLMVPBV = dblSETCLMVPBV
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (87,1).
    ''' </summary>
    Public Property SETCLMVDeals() As Double
        Get
            SETCLMVDeals = dblSETCLMVDeals
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (87,3).
    ''' </summary>
    Public Property SETCLMVAccVol() As Double
        Get
            SETCLMVAccVol = dblSETCLMVAccVol
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (87,2).
    ''' </summary>
    Public Property SETCLMVAccVal() As Double
        Get
            SETCLMVAccVal = dblSETCLMVAccVal
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (89,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETCLMVUp() As Double
        Get
            SETCLMVUp = dblSETCLMVUp
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (91,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETCLMVDown() As Double
        Get
            SETCLMVDown = dblSETCLMVDown
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (90,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SETCLMVNoChg() As Double
        Get
            SETCLMVNoChg = dblSETCLMVNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVNoChg = Value
        End Set
    End Property
    Public Property SETCLMVPUp() As Double
        Get
            SETCLMVPUp = dblSETCLMVPUp
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPUp = Value
        End Set
    End Property
    Public Property SETCLMVPDown() As Double
        Get
            SETCLMVPDown = dblSETCLMVPDown
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPDown = Value
        End Set
    End Property
    Public Property SETCLMVPNoChg() As Double
        Get
            SETCLMVPNoChg = dblSETCLMVPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (89,3).
    ''' </summary>
    Public Property SETCLMVVolUp() As Double
        Get
            SETCLMVVolUp = dblSETCLMVVolUp
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (91,3).
    ''' </summary>
    Public Property SETCLMVVolDown() As Double
        Get
            SETCLMVVolDown = dblSETCLMVVolDown
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (90,3).
    ''' </summary>
    Public Property SETCLMVVolNoChg() As Double
        Get
            SETCLMVVolNoChg = dblSETCLMVVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETCLMVVolNoChg = Value
        End Set
    End Property


    ''' <summary>
    ''' SET50FF pass-through properties. Values set here are stored even when bIsSupportSET50FF is
    ''' false, but then they are not drawn.
    ''' </summary>
    Public Property SET50FFIndex() As Double
        Get
            ' Returns the stored field whether or not the SET50FF block is being drawn.
            SET50FFIndex = dblSET50FFIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores the level for (120,1).
            dblSET50FFIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (120,1) and (120,2) and for the text of (120,2).
    ''' </summary>
    Public Property SET50FFChg() As Double
        Get
            SET50FFChg = dblSET50FFChg
        End Get
        Set(ByVal Value As Double)
            dblSET50FFChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (120,3).
    ''' </summary>
    Public Property SET50FFPChg() As Double
        Get
            SET50FFPChg = dblSET50FFPChg
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SET50FF price colours; its text goes to (122,1).
    ''' </summary>
    Public Property SET50FFPrev() As Double
        Get
            SET50FFPrev = dblSET50FFPrev
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (122,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property SET50FFOpen() As Double
        Get
            SET50FFOpen = dblSET50FFOpen
        End Get
        Set(ByVal Value As Double)
            dblSET50FFOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (122,3).
    ''' </summary>
    Public Property SET50FFHigh() As Double
        Get
            SET50FFHigh = dblSET50FFHigh
        End Get
        Set(ByVal Value As Double)
            dblSET50FFHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (124,1).
    ''' </summary>
    Public Property SET50FFLow() As Double
        Get
            SET50FFLow = dblSET50FFLow
        End Get
        Set(ByVal Value As Double)
            dblSET50FFLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (124,2).
    ''' </summary>
    Public Property SET50FFPE() As Double
        Get
            SET50FFPE = dblSET50FFPE
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (124,3).
    ''' </summary>
    Public Property SET50FFPBV() As Double
        Get
            SET50FFPBV = dblSET50FFPBV
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (126,1).
    ''' </summary>
    Public Property SET50FFDeals() As Double
        Get
            SET50FFDeals = dblSET50FFDeals
        End Get
        Set(ByVal Value As Double)
            dblSET50FFDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (126,3).
    ''' </summary>
    Public Property SET50FFAccVol() As Double
        Get
            SET50FFAccVol = dblSET50FFAccVol
        End Get
        Set(ByVal Value As Double)
            dblSET50FFAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (126,2).
    ''' </summary>
    Public Property SET50FFAccVal() As Double
        Get
            SET50FFAccVal = dblSET50FFAccVal
        End Get
        Set(ByVal Value As Double)
            dblSET50FFAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (128,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET50FFUp() As Double
        Get
            SET50FFUp = dblSET50FFUp
        End Get
        Set(ByVal Value As Double)
            dblSET50FFUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (130,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET50FFDown() As Double
        Get
            SET50FFDown = dblSET50FFDown
        End Get
        Set(ByVal Value As Double)
            dblSET50FFDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (129,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET50FFNoChg() As Double
        Get
            SET50FFNoChg = dblSET50FFNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50FFNoChg = Value
        End Set
    End Property
    Public Property SET50FFPUp() As Double
        Get
            SET50FFPUp = dblSET50FFPUp
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPUp = Value
        End Set
    End Property
    Public Property SET50FFPDown() As Double
        Get
            SET50FFPDown = dblSET50FFPDown
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPDown = Value
        End Set
    End Property
    Public Property SET50FFPNoChg() As Double
        Get
            SET50FFPNoChg = dblSET50FFPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50FFPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (128,3).
    ''' </summary>
    Public Property SET50FFVolUp() As Double
        Get
            SET50FFVolUp = dblSET50FFVolUp
        End Get
        Set(ByVal Value As Double)
            dblSET50FFVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (130,3).
    ''' </summary>
    Public Property SET50FFVolDown() As Double
        Get
            SET50FFVolDown = dblSET50FFVolDown
        End Get
        Set(ByVal Value As Double)
            dblSET50FFVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (129,3).
    ''' </summary>
    Public Property SET50FFVolNoChg() As Double
        Get
            SET50FFVolNoChg = dblSET50FFVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50FFVolNoChg = Value
        End Set
    End Property


    ''' <summary>
    ''' SET100FF pass-through properties. Values set here are stored even when bIsSupportSET100FF is
    ''' false, but then they are not drawn.
    ''' </summary>
    Public Property SET100FFIndex() As Double
        Get
            ' Returns the stored field whether or not the SET100FF block is being drawn.
            SET100FFIndex = dblSET100FFIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores the level for (133,1).
            dblSET100FFIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (133,1) and (133,2) and for the text of (133,2).
    ''' </summary>
    Public Property SET100FFChg() As Double
        Get
            SET100FFChg = dblSET100FFChg
        End Get
        Set(ByVal Value As Double)
            dblSET100FFChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (133,3).
    ''' </summary>
    Public Property SET100FFPChg() As Double
        Get
            SET100FFPChg = dblSET100FFPChg
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SET100FF price colours; its text goes to (135,1).
    ''' </summary>
    Public Property SET100FFPrev() As Double
        Get
            SET100FFPrev = dblSET100FFPrev
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (135,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property SET100FFOpen() As Double
        Get
            SET100FFOpen = dblSET100FFOpen
        End Get
        Set(ByVal Value As Double)
            dblSET100FFOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (135,3).
    ''' </summary>
    Public Property SET100FFHigh() As Double
        Get
            SET100FFHigh = dblSET100FFHigh
        End Get
        Set(ByVal Value As Double)
            dblSET100FFHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (137,1).
    ''' </summary>
    Public Property SET100FFLow() As Double
        Get
            SET100FFLow = dblSET100FFLow
        End Get
        Set(ByVal Value As Double)
            dblSET100FFLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (137,2).
    ''' </summary>
    Public Property SET100FFPE() As Double
        Get
            SET100FFPE = dblSET100FFPE
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (137,3).
    ''' </summary>
    Public Property SET100FFPBV() As Double
        Get
            SET100FFPBV = dblSET100FFPBV
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (139,1).
    ''' </summary>
    Public Property SET100FFDeals() As Double
        Get
            SET100FFDeals = dblSET100FFDeals
        End Get
        Set(ByVal Value As Double)
            dblSET100FFDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (139,3).
    ''' </summary>
    Public Property SET100FFAccVol() As Double
        Get
            SET100FFAccVol = dblSET100FFAccVol
        End Get
        Set(ByVal Value As Double)
            dblSET100FFAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (139,2).
    ''' </summary>
    Public Property SET100FFAccVal() As Double
        Get
            SET100FFAccVal = dblSET100FFAccVal
        End Get
        Set(ByVal Value As Double)
            dblSET100FFAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (141,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET100FFUp() As Double
        Get
            SET100FFUp = dblSET100FFUp
        End Get
        Set(ByVal Value As Double)
            dblSET100FFUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (143,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET100FFDown() As Double
        Get
            SET100FFDown = dblSET100FFDown
        End Get
        Set(ByVal Value As Double)
            dblSET100FFDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (142,1), or N/A when exactly 0.
    ''' </summary>
    Public Property SET100FFNoChg() As Double
        Get
            SET100FFNoChg = dblSET100FFNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100FFNoChg = Value
        End Set
    End Property
    Public Property SET100FFPUp() As Double
        Get
            SET100FFPUp = dblSET100FFPUp
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPUp = Value
        End Set
    End Property
    Public Property SET100FFPDown() As Double
        Get
            SET100FFPDown = dblSET100FFPDown
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPDown = Value
        End Set
    End Property
    Public Property SET100FFPNoChg() As Double
        Get
            SET100FFPNoChg = dblSET100FFPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100FFPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (141,3).
    ''' </summary>
    Public Property SET100FFVolUp() As Double
        Get
            SET100FFVolUp = dblSET100FFVolUp
        End Get
        Set(ByVal Value As Double)
            dblSET100FFVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (143,3).
    ''' </summary>
    Public Property SET100FFVolDown() As Double
        Get
            SET100FFVolDown = dblSET100FFVolDown
        End Get
        Set(ByVal Value As Double)
            dblSET100FFVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (142,3).
    ''' </summary>
    Public Property SET100FFVolNoChg() As Double
        Get
            SET100FFVolNoChg = dblSET100FFVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100FFVolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' sSET pass-through properties. They are read only by the row 68 block of RefreshTextMatrix.
    ''' </summary>
    Public Property sSETIndex() As Double
        Get
            ' Returns the lower-case-prefixed field dblsSETIndex.
            sSETIndex = dblsSETIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores the level for (68,1).
            dblsSETIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (68,1) and (68,2) and for the text of (68,2).
    ''' </summary>
    Public Property sSETChg() As Double
        Get
            sSETChg = dblsSETChg
        End Get
        Set(ByVal Value As Double)
            dblsSETChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (68,3).
    ''' </summary>
    Public Property sSETPChg() As Double
        Get
            sSETPChg = dblsSETPChg
        End Get
        Set(ByVal Value As Double)
            dblsSETPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the sSET price colours; its text goes to (70,1).
    ''' </summary>
    Public Property sSETPrev() As Double
        Get
            sSETPrev = dblsSETPrev
        End Get
        Set(ByVal Value As Double)
            dblsSETPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (70,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property sSETOpen() As Double
        Get
            sSETOpen = dblsSETOpen
        End Get
        Set(ByVal Value As Double)
            dblsSETOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (70,3).
    ''' </summary>
    Public Property sSETHigh() As Double
        Get
            sSETHigh = dblsSETHigh
        End Get
        Set(ByVal Value As Double)
            dblsSETHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (72,1).
    ''' </summary>
    Public Property sSETLow() As Double
        Get
            sSETLow = dblsSETLow
        End Get
        Set(ByVal Value As Double)
            dblsSETLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (72,2).
    ''' </summary>
    Public Property sSETPE() As Double
        Get
            sSETPE = dblsSETPE
        End Get
        Set(ByVal Value As Double)
            dblsSETPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (72,3).
    ''' </summary>
    Public Property sSETPBV() As Double
        Get
            sSETPBV = dblsSETPBV
        End Get
        Set(ByVal Value As Double)
            dblsSETPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (74,1).
    ''' </summary>
    Public Property sSETDeals() As Double
        Get
            sSETDeals = dblsSETDeals
        End Get
        Set(ByVal Value As Double)
            dblsSETDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (74,3).
    ''' </summary>
    Public Property sSETAccVol() As Double
        Get
            sSETAccVol = dblsSETAccVol
        End Get
        Set(ByVal Value As Double)
            dblsSETAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (74,2).
    ''' </summary>
    Public Property sSETAccVal() As Double
        Get
            sSETAccVal = dblsSETAccVal
        End Get
        Set(ByVal Value As Double)
            dblsSETAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (76,1), or N/A when exactly 0.
    ''' </summary>
    Public Property sSETUp() As Double
        Get
            sSETUp = dblsSETUp
        End Get
        Set(ByVal Value As Double)
            dblsSETUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (78,1), or N/A when exactly 0.
    ''' </summary>
    Public Property sSETDown() As Double
        Get
            sSETDown = dblsSETDown
        End Get
        Set(ByVal Value As Double)
            dblsSETDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (77,1), or N/A when exactly 0.
    ''' </summary>
    Public Property sSETNoChg() As Double
        Get
            sSETNoChg = dblsSETNoChg
        End Get
        Set(ByVal Value As Double)
            dblsSETNoChg = Value
        End Set
    End Property
    Public Property sSETPUp() As Double
        Get
            sSETPUp = dblsSETPUp
        End Get
        Set(ByVal Value As Double)
            dblsSETPUp = Value
        End Set
    End Property
    Public Property sSETPDown() As Double
        Get
            sSETPDown = dblsSETPDown
        End Get
        Set(ByVal Value As Double)
            dblsSETPDown = Value
        End Set
    End Property
    Public Property sSETPNoChg() As Double
        Get
            sSETPNoChg = dblsSETPNoChg
        End Get
        Set(ByVal Value As Double)
            dblsSETPNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (76,3).
    ''' </summary>
    Public Property sSETVolUp() As Double
        Get
            sSETVolUp = dblsSETVolUp
        End Get
        Set(ByVal Value As Double)
            dblsSETVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (78,3).
    ''' </summary>
    Public Property sSETVolDown() As Double
        Get
            sSETVolDown = dblsSETVolDown
        End Get
        Set(ByVal Value As Double)
            dblsSETVolDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (77,3).
    ''' </summary>
    Public Property sSETVolNoChg() As Double
        Get
            sSETVolNoChg = dblsSETVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblsSETVolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' SET100 count properties. RefreshTextMatrix compares each one with 0 to choose between N/A
    ''' and a number.
    ''' </summary>
    Public Property SET100VolDown() As Double
        Get
            ' Returns the down volume shown at (39,3).
            SET100VolDown = dblSET100VolDown
        End Get
        Set(ByVal Value As Double)
            ' Stores it; 2500000.4 would be shown rounded with no decimals by FormatNumber.
            dblSET100VolDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (38,3).
    ''' </summary>
    Public Property SET100VolNoChg() As Double
        Get
            SET100VolNoChg = dblSET100VolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100VolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (37,3).
    ''' </summary>
    Public Property SET100VolUp() As Double
        Get
            SET100VolUp = dblSET100VolUp
        End Get
        Set(ByVal Value As Double)
            dblSET100VolUp = Value
        End Set
    End Property

    Public Property SET100PDown() As Double
        Get
            SET100PDown = dblSET100PDown
        End Get
        Set(ByVal Value As Double)
            dblSET100PDown = Value
        End Set
    End Property

    Public Property SET100PNoChg() As Double
        Get
            SET100PNoChg = dblSET100PNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100PNoChg = Value
        End Set
    End Property

    Public Property SET100PUp() As Double
        Get
            SET100PUp = dblSET100PUp
        End Get
        Set(ByVal Value As Double)
            dblSET100PUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (39,1).
    ''' </summary>
    Public Property SET100Down() As Double
        Get
            SET100Down = dblSET100Down
        End Get
        Set(ByVal Value As Double)
            dblSET100Down = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (38,1).
    ''' </summary>
    Public Property SET100NoChg() As Double
        Get
            SET100NoChg = dblSET100NoChg
        End Get
        Set(ByVal Value As Double)
            dblSET100NoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (37,1).
    ''' </summary>
    Public Property SET100Up() As Double
        Get
            SET100Up = dblSET100Up
        End Get
        Set(ByVal Value As Double)
            dblSET100Up = Value
        End Set
    End Property

    ''' <summary>
    ''' SET50 count properties. RefreshTextMatrix compares each one with 0 to choose between N/A and
    ''' a number.
    ''' </summary>
    Public Property SET50VolDown() As Double
        Get
            ' Returns the down volume shown at (26,3).
            SET50VolDown = dblSET50VolDown
        End Get
        Set(ByVal Value As Double)
            ' Stores it; an exact 0 makes the next refresh write N/A to (26,3).
            dblSET50VolDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (25,3).
    ''' </summary>
    Public Property SET50VolNoChg() As Double
        Get
            SET50VolNoChg = dblSET50VolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50VolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (24,3).
    ''' </summary>
    Public Property SET50VolUp() As Double
        Get
            SET50VolUp = dblSET50VolUp
        End Get
        Set(ByVal Value As Double)
            dblSET50VolUp = Value
        End Set
    End Property

    Public Property SET50PDown() As Double
        Get
            SET50PDown = dblSET50PDown
        End Get
        Set(ByVal Value As Double)
            dblSET50PDown = Value
        End Set
    End Property

    Public Property SET50PNoChg() As Double
        Get
            SET50PNoChg = dblSET50PNoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50PNoChg = Value
        End Set
    End Property

    Public Property SET50PUp() As Double
        Get
            SET50PUp = dblSET50PUp
        End Get
        Set(ByVal Value As Double)
            dblSET50PUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (26,1).
    ''' </summary>
    Public Property SET50Down() As Double
        Get
            SET50Down = dblSET50Down
        End Get
        Set(ByVal Value As Double)
            dblSET50Down = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (25,1).
    ''' </summary>
    Public Property SET50NoChg() As Double
        Get
            SET50NoChg = dblSET50NoChg
        End Get
        Set(ByVal Value As Double)
            dblSET50NoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (24,1).
    ''' </summary>
    Public Property SET50Up() As Double
        Get
            SET50Up = dblSET50Up
        End Get
        Set(ByVal Value As Double)
            dblSET50Up = Value
        End Set
    End Property

    ''' <summary>
    ''' SETHD properties. They are read only by the row 55 block of RefreshTextMatrix.
    ''' </summary>
    Public Property SETHDVolDown() As Double
        Get
            ' Returns the down volume shown at (65,3).
            SETHDVolDown = dblSETHDVolDown
        End Get
        Set(ByVal Value As Double)
            ' Stores it for the next refresh of (65,3).
            dblSETHDVolDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (64,3).
    ''' </summary>
    Public Property SETHDVolNoChg() As Double
        Get
            SETHDVolNoChg = dblSETHDVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETHDVolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (63,3).
    ''' </summary>
    Public Property SETHDVolUp() As Double
        Get
            SETHDVolUp = dblSETHDVolUp
        End Get
        Set(ByVal Value As Double)
            dblSETHDVolUp = Value
        End Set
    End Property

    Public Property SETHDPDown() As Double
        Get
            SETHDPDown = dblSETHDPDown
        End Get
        Set(ByVal Value As Double)
            dblSETHDPDown = Value
        End Set
    End Property

    Public Property SETHDPNoChg() As Double
        Get
            SETHDPNoChg = dblSETHDPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETHDPNoChg = Value
        End Set
    End Property

    Public Property SETHDPUp() As Double
        Get
            SETHDPUp = dblSETHDPUp
        End Get
        Set(ByVal Value As Double)
            dblSETHDPUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (65,1).
    ''' </summary>
    Public Property SETHDDown() As Double
        Get
            SETHDDown = dblSETHDDown
        End Get
        Set(ByVal Value As Double)
            dblSETHDDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (64,1).
    ''' </summary>
    Public Property SETHDNoChg() As Double
        Get
            SETHDNoChg = dblSETHDNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETHDNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (63,1).
    ''' </summary>
    Public Property SETHDUp() As Double
        Get
            SETHDUp = dblSETHDUp
        End Get
        Set(ByVal Value As Double)
            dblSETHDUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (61,2) with two decimals.
    ''' </summary>
    Public Property SETHDAccVal() As Double
        Get
            SETHDAccVal = dblSETHDAccVal
        End Get
        Set(ByVal Value As Double)
            dblSETHDAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (61,3) with no decimals.
    ''' </summary>
    Public Property SETHDAccVol() As Double
        Get
            SETHDAccVol = dblSETHDAccVol
        End Get
        Set(ByVal Value As Double)
            dblSETHDAccVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (61,1) with no decimals.
    ''' </summary>
    Public Property SETHDDeals() As Double
        Get
            SETHDDeals = dblSETHDDeals
        End Get
        Set(ByVal Value As Double)
            dblSETHDDeals = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (59,3).
    ''' </summary>
    Public Property SETHDPBV() As Double
        Get
            SETHDPBV = dblSETHDPBV
        End Get
        Set(ByVal Value As Double)
            dblSETHDPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (59,2).
    ''' </summary>
    Public Property SETHDPE() As Double
        Get
            SETHDPE = dblSETHDPE
        End Get
        Set(ByVal Value As Double)
            dblSETHDPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (59,1); 0 gives NoChgColor.
    ''' </summary>
    Public Property SETHDLow() As Double
        Get
            SETHDLow = dblSETHDLow
        End Get
        Set(ByVal Value As Double)
            dblSETHDLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (57,3); 0 gives NoChgColor.
    ''' </summary>
    Public Property SETHDHigh() As Double
        Get
            SETHDHigh = dblSETHDHigh
        End Get
        Set(ByVal Value As Double)
            dblSETHDHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (57,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property SETHDOpen() As Double
        Get
            SETHDOpen = dblSETHDOpen
        End Get
        Set(ByVal Value As Double)
            dblSETHDOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SETHD price colours; its text goes to (57,1).
    ''' </summary>
    Public Property SETHDPrev() As Double
        Get
            SETHDPrev = dblSETHDPrev
        End Get
        Set(ByVal Value As Double)
            dblSETHDPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the colour and the text of (55,3).
    ''' </summary>
    Public Property SETHDPChg() As Double
        Get
            SETHDPChg = dblSETHDPChg
        End Get
        Set(ByVal Value As Double)
            dblSETHDPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Read for the shared colour of (55,1) and (55,2) and for the text of (55,2).
    ''' </summary>
    Public Property SETHDChg() As Double
        Get
            SETHDChg = dblSETHDChg
        End Get
        Set(ByVal Value As Double)
            dblSETHDChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds the text of (55,1), whose colour follows SETHDChg rather than this value.
    ''' </summary>
    Public Property SETHDIndex() As Double
        Get
            SETHDIndex = dblSETHDIndex
        End Get
        Set(ByVal Value As Double)
            dblSETHDIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' MAI open and ratio properties. MAIOpen of 0 gives the neutral colour in row 44 column 2.
    ''' </summary>
    Public Property MAIPBV() As Double
        Get
            ' Returns the ratio shown at (46,3).
            MAIPBV = dblMAIPBV
        End Get
        Set(ByVal Value As Double)
            ' Stores it; it is shown in ValueColor whatever its sign.
            dblMAIPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (46,2).
    ''' </summary>
    Public Property MAIPE() As Double
        Get
            MAIPE = dblMAIPE
        End Get
        Set(ByVal Value As Double)
            dblMAIPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (44,2). With MAIPrev at 300 and this at 297, the colour comes from comparing 297
    ''' against 300.
    ''' </summary>
    Public Property MAIOpen() As Double
        Get
            MAIOpen = dblMAIOpen
        End Get
        Set(ByVal Value As Double)
            dblMAIOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (33,3).
    ''' </summary>
    Public Property SET100PBV() As Double
        Get
            SET100PBV = dblSET100PBV
        End Get
        Set(ByVal Value As Double)
            dblSET100PBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (33,2).
    ''' </summary>
    Public Property SET100PE() As Double
        Get
            SET100PE = dblSET100PE
        End Get
        Set(ByVal Value As Double)
            dblSET100PE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (31,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property SET100Open() As Double
        Get
            SET100Open = dblSET100Open
        End Get
        Set(ByVal Value As Double)
            dblSET100Open = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (20,3).
    ''' </summary>
    Public Property SET50PBV() As Double
        Get
            SET50PBV = dblSET50PBV
        End Get
        Set(ByVal Value As Double)
            dblSET50PBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (20,2).
    ''' </summary>
    Public Property SET50PE() As Double
        Get
            SET50PE = dblSET50PE
        End Get
        Set(ByVal Value As Double)
            dblSET50PE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (18,2); 0 gives NoChgColor.
    ''' </summary>
    Public Property SET50Open() As Double
        Get
            SET50Open = dblSET50Open
        End Get
        Set(ByVal Value As Double)
            dblSET50Open = Value
        End Set
    End Property


    ''' <summary>
    ''' SET ratio and open properties. SETOpen of 0 gives the neutral colour in row 5 column 2.
    ''' </summary>
    Public Property SETPBV() As Double
        Get
            ' Returns the ratio shown at (7,3).
            SETPBV = dblSETPBV
        End Get
        Set(ByVal Value As Double)
            ' Stores it; no sign or size changes its ValueColor.
            dblSETPBV = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (7,2).
    ''' </summary>
    Public Property SETPE() As Double
        Get
            SETPE = dblSETPE
        End Get
        Set(ByVal Value As Double)
            dblSETPE = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (5,2). With SETPrev at 1600 and this at 1602, the colour comes from comparing 1602
    ''' against 1600.
    ''' </summary>
    Public Property SETOpen() As Double
        Get
            SETOpen = dblSETOpen
        End Get
        Set(ByVal Value As Double)
            dblSETOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (35,3) with no decimals.
    ''' </summary>
    Public Property SET100AccVol() As Double
        Get
            SET100AccVol = dblSET100AccVol
        End Get
        Set(ByVal Value As Double)
            dblSET100AccVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (35,2) with two decimals.
    ''' </summary>
    Public Property SET100AccVal() As Double
        Get
            SET100AccVal = dblSET100AccVal
        End Get
        Set(ByVal Value As Double)
            dblSET100AccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (35,1) with no decimals.
    ''' </summary>
    Public Property SET100Deals() As Double
        Get
            SET100Deals = dblSET100Deals
        End Get
        Set(ByVal Value As Double)
            dblSET100Deals = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (22,3).
    ''' </summary>
    Public Property SET50AccVol() As Double
        Get
            SET50AccVol = dblSET50AccVol
        End Get
        Set(ByVal Value As Double)
            dblSET50AccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (22,2).
    ''' </summary>
    Public Property SET50AccVal() As Double
        Get
            SET50AccVal = dblSET50AccVal
        End Get
        Set(ByVal Value As Double)
            dblSET50AccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (22,1).
    ''' </summary>
    Public Property SET50Deals() As Double
        Get
            SET50Deals = dblSET50Deals
        End Get
        Set(ByVal Value As Double)
            dblSET50Deals = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (44,3); 0 gives NoChgColor.
    ''' </summary>
    Public Property MAIHigh() As Double
        Get
            MAIHigh = dblMAIHigh
        End Get
        Set(ByVal Value As Double)
            dblMAIHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (46,1); 0 gives NoChgColor.
    ''' </summary>
    Public Property MAILow() As Double
        Get
            MAILow = dblMAILow
        End Get
        Set(ByVal Value As Double)
            dblMAILow = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the MAI price colours; its text goes to (44,1).
    ''' </summary>
    Public Property MAIPrev() As Double
        Get
            MAIPrev = dblMAIPrev
        End Get
        Set(ByVal Value As Double)
            dblMAIPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' SET low, high and previous close. SETPrev is the base for colouring SETOpen, SETHigh and
    ''' SETLow.
    ''' </summary>
    Public Property SETLow() As Double
        Get
            ' Returns the value written to (7,1).
            SETLow = dblSETLow
        End Get
        Set(ByVal Value As Double)
            ' Stores it; an exact 0 makes the next refresh use NoChgColor for (7,1).
            dblSETLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (5,3).
    ''' </summary>
    Public Property SETHigh() As Double
        Get
            SETHigh = dblSETHigh
        End Get
        Set(ByVal Value As Double)
            dblSETHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (5,1), which is painted in PrevColor.
    ''' </summary>
    Public Property SETPrev() As Double
        Get
            SETPrev = dblSETPrev
        End Get
        Set(ByVal Value As Double)
            dblSETPrev = Value
        End Set
    End Property

    ''' <summary>
    ''' SET level and change. SETChg and SETPChg are compared with 0 to pick the colour of row 3.
    ''' </summary>
    Public Property SETIndex() As Double
        Get
            ' Returns the level written to (3,1).
            SETIndex = dblSETIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores it; 1598.756 is shown as "1,598.76".
            dblSETIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (3,2) and the colour of (3,1) and (3,2).
    ''' </summary>
    Public Property SETChg() As Double
        Get
            SETChg = dblSETChg
        End Get
        Set(ByVal Value As Double)
            dblSETChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text and the colour of (3,3).
    ''' </summary>
    Public Property SETPChg() As Double
        Get
            SETPChg = dblSETPChg
        End Get
        Set(ByVal Value As Double)
            dblSETPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (9,1).
    ''' </summary>
    Public Property SETDeals() As Double
        Get
            SETDeals = dblSETDeals
        End Get
        Set(ByVal Value As Double)
            dblSETDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (9,2).
    ''' </summary>
    Public Property SETAccVal() As Double
        Get
            SETAccVal = dblSETAccVal
        End Get
        Set(ByVal Value As Double)
            dblSETAccVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (9,3).
    ''' </summary>
    Public Property SETAccVol() As Double
        Get
            SETAccVol = dblSETAccVol
        End Get
        Set(ByVal Value As Double)
            dblSETAccVol = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (16,1), coloured by SET50Chg.
    ''' </summary>
    Public Property SET50Index() As Double
        Get
            SET50Index = dblSET50Index
        End Get
        Set(ByVal Value As Double)
            dblSET50Index = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (16,2) and the colour of (16,1) and (16,2).
    ''' </summary>
    Public Property SET50Chg() As Double
        Get
            SET50Chg = dblSET50Chg
        End Get
        Set(ByVal Value As Double)
            dblSET50Chg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (16,3).
    ''' </summary>
    Public Property SET50PChg() As Double
        Get
            SET50PChg = dblSET50PChg
        End Get
        Set(ByVal Value As Double)
            dblSET50PChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SET50 price colours; its text goes to (18,1).
    ''' </summary>
    Public Property SET50Prev() As Double
        Get
            SET50Prev = dblSET50Prev
        End Get
        Set(ByVal Value As Double)
            dblSET50Prev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (18,3).
    ''' </summary>
    Public Property SET50High() As Double
        Get
            SET50High = dblSET50High
        End Get
        Set(ByVal Value As Double)
            dblSET50High = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (20,1).
    ''' </summary>
    Public Property SET50Low() As Double
        Get
            SET50Low = dblSET50Low
        End Get
        Set(ByVal Value As Double)
            dblSET50Low = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (29,1), coloured by SET100Chg.
    ''' </summary>
    Public Property SET100Index() As Double
        Get
            SET100Index = dblSET100Index
        End Get
        Set(ByVal Value As Double)
            dblSET100Index = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (29,2) and the colour of (29,1) and (29,2).
    ''' </summary>
    Public Property SET100Chg() As Double
        Get
            SET100Chg = dblSET100Chg
        End Get
        Set(ByVal Value As Double)
            dblSET100Chg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (29,3).
    ''' </summary>
    Public Property SET100PChg() As Double
        Get
            SET100PChg = dblSET100PChg
        End Get
        Set(ByVal Value As Double)
            dblSET100PChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Base of the SET100 price colours; its text goes to (31,1).
    ''' </summary>
    Public Property SET100Prev() As Double
        Get
            SET100Prev = dblSET100Prev
        End Get
        Set(ByVal Value As Double)
            dblSET100Prev = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (31,3).
    ''' </summary>
    Public Property SET100High() As Double
        Get
            SET100High = dblSET100High
        End Get
        Set(ByVal Value As Double)
            dblSET100High = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (33,1).
    ''' </summary>
    Public Property SET100Low() As Double
        Get
            SET100Low = dblSET100Low
        End Get
        Set(ByVal Value As Double)
            dblSET100Low = Value
        End Set
    End Property

    ''' <summary>
    ''' SET count properties. A value of exactly 0 is displayed as N/A, so a real zero count cannot
    ''' be told apart from a missing one.
    ''' </summary>
    Public Property SETUp() As Double
        Get
            ' Returns the count written to (11,1).
            SETUp = dblSETUp
        End Get
        Set(ByVal Value As Double)
            ' Stores it; 1203 is shown as "1,203" with a comma as the group separator.
            dblSETUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (12,1).
    ''' </summary>
    Public Property SETNoChg() As Double
        Get
            SETNoChg = dblSETNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (13,1).
    ''' </summary>
    Public Property SETDown() As Double
        Get
            SETDown = dblSETDown
        End Get
        Set(ByVal Value As Double)
            dblSETDown = Value
        End Set
    End Property

    Public Property SETPUp() As Double
        Get
            SETPUp = dblSETPUp
        End Get
        Set(ByVal Value As Double)
            dblSETPUp = Value
        End Set
    End Property

    Public Property SETPNoChg() As Double
        Get
            SETPNoChg = dblSETPNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETPNoChg = Value
        End Set
    End Property

    Public Property SETPDown() As Double
        Get
            SETPDown = dblSETPDown
        End Get
        Set(ByVal Value As Double)
            dblSETPDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (11,3).
    ''' </summary>
    Public Property SETVolUp() As Double
        Get
            SETVolUp = dblSETVolUp
        End Get
        Set(ByVal Value As Double)
            dblSETVolUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (12,3).
    ''' </summary>
    Public Property SETVolNoChg() As Double
        Get
            SETVolNoChg = dblSETVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblSETVolNoChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (13,3).
    ''' </summary>
    Public Property SETVolDown() As Double
        Get
            SETVolDown = dblSETVolDown
        End Get
        Set(ByVal Value As Double)
            dblSETVolDown = Value
        End Set
    End Property

    ''' <summary>
    ''' MAI level, change and totals. They are shown in rows 42 and 48.
    ''' </summary>
    Public Property MAIIndex() As Double
        Get
            ' Returns the level written to (42,1).
            MAIIndex = dblMAIIndex
        End Get
        Set(ByVal Value As Double)
            ' Stores it for (42,1), whose colour follows MAIChg.
            dblMAIIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds the text of (42,2) and the colour of (42,1) and (42,2).
    ''' </summary>
    Public Property MAIChg() As Double
        Get
            MAIChg = dblMAIChg
        End Get
        Set(ByVal Value As Double)
            dblMAIChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (42,3).
    ''' </summary>
    Public Property MAIPChg() As Double
        Get
            MAIPChg = dblMAIPChg
        End Get
        Set(ByVal Value As Double)
            dblMAIPChg = Value
        End Set
    End Property

    ''' <summary>
    ''' Feeds (48,1).
    ''' </summary>
    Public Property MAIDeals() As Double
        Get
            MAIDeals = dblMAIDeals
        End Get
        Set(ByVal Value As Double)
            dblMAIDeals = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (48,2).
    ''' </summary>
    Public Property MAIAccVal() As Double
        Get
            MAIAccVal = dblMAIAccVal
        End Get
        Set(ByVal Value As Double)
            dblMAIAccVal = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (48,3).
    ''' </summary>
    Public Property MAIAccVol() As Double
        Get
            MAIAccVol = dblMAIAccVol
        End Get
        Set(ByVal Value As Double)
            dblMAIAccVol = Value
        End Set
    End Property
    ''' <summary>
    ''' MAI count properties. These are always shown as numbers, including 0.
    ''' </summary>
    Public Property MAIUp() As Double
        Get
            ' Returns the count written to (50,1).
            MAIUp = dblMAIUp
        End Get
        Set(ByVal Value As Double)
            ' Stores it; 0 is shown as "0" in UpColor.
            dblMAIUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (51,1).
    ''' </summary>
    Public Property MAINoChg() As Double
        Get
            MAINoChg = dblMAINoChg
        End Get
        Set(ByVal Value As Double)
            dblMAINoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (52,1).
    ''' </summary>
    Public Property MAIDown() As Double
        Get
            MAIDown = dblMAIDown
        End Get
        Set(ByVal Value As Double)
            dblMAIDown = Value
        End Set
    End Property
    Public Property MAIPUp() As Double
        Get
            MAIPUp = dblMAIPUp
        End Get
        Set(ByVal Value As Double)
            dblMAIPUp = Value
        End Set
    End Property
    Public Property MAIPNoChg() As Double
        Get
            MAIPNoChg = dblMAIPNoChg
        End Get
        Set(ByVal Value As Double)
            dblMAIPNoChg = Value
        End Set
    End Property
    Public Property MAIPDown() As Double
        Get
            MAIPDown = dblMAIPDown
        End Get
        Set(ByVal Value As Double)
            dblMAIPDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (50,3).
    ''' </summary>
    Public Property MAIVolUp() As Double
        Get
            MAIVolUp = dblMAIVolUp
        End Get
        Set(ByVal Value As Double)
            dblMAIVolUp = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (51,3).
    ''' </summary>
    Public Property MAIVolNoChg() As Double
        Get
            MAIVolNoChg = dblMAIVolNoChg
        End Get
        Set(ByVal Value As Double)
            dblMAIVolNoChg = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds (52,3).
    ''' </summary>
    Public Property MAIVolDown() As Double
        Get
            MAIVolDown = dblMAIVolDown
        End Get
        Set(ByVal Value As Double)
            dblMAIVolDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Repaints every index block in the grid: first the font colours of a block, then its text,
    ''' block by block from row 3 down. Rows of an optional block whose support flag is false are
    ''' not touched and keep whatever they showed before. Column 2 of the count rows gets no text
    ''' here and is drawn by DrawCustomTextMatrix instead.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByRef wcMarketInfo As wcMarketInfo)
        ' Any exception stops the rest of the repaint. Cells already written in this pass keep
        ' their new values, and later cells keep their old ones.
        Try
            ' Holds the colour for the next cell or pair of cells. It is reassigned before each
            ' use, so within a block a colour is reused only where one value paints two cells, as
            ' with the level and the change.
            Dim fColor As System.Drawing.Color
            ' Inside this With, dotted calls go to the grid passed in, while undotted names such
            ' as SETChg are this object's properties. If the grid is Nothing, the first dotted
            ' call throws, the Catch logs it, and no cell changes.
            With wcMarketInfo
                ' The change is compared with 0, and the same colour is used for both the index
                ' level and the change. So the level cell turns the change's colour, not a colour
                ' of its own.
                fColor = .GetCompareColor(0, SETChg)
                ' The level cell takes the change's colour. With SETChg at 4.2, both (3,1) and
                ' (3,2) get whatever GetCompareColor returns for 4.2 against 0.
                .RefreshFontColor(3, 1, fColor)
                ' The same colour value is reused for the change cell; no second comparison is
                ' made.
                .RefreshFontColor(3, 2, fColor)
                ' The percent change gets its own comparison, even though it normally has the same
                ' sign as the change.
                fColor = .GetCompareColor(0, SETPChg)
                ' Of the three cells in row 3, (3,3) is the one that uses the percent-change
                ' comparison.
                .RefreshFontColor(3, 3, fColor)

                ' The previous close is always shown in PrevColor, because it is the base that the
                ' other prices are compared with.
                .RefreshFontColor(5, 1, .PrevColor)
                ' A High of 0 means no figure yet. It gets NoChgColor instead of being compared
                ' with Prev, which would colour an empty price as a move.
                If SETHigh = 0 Then
                    ' Chosen only when SETHigh is exactly 0; a High of 0.001 goes to the
                    ' comparison instead.
                    fColor = .NoChgColor
                Else
                    ' Prev is the first argument and High the second. With SETPrev 1600 and
                    ' SETHigh 1615.5 the grid compares 1615.5 against 1600. SETPrev is not tested
                    ' for 0, so a Prev of 0 makes any High compare against 0.
                    fColor = .GetCompareColor(SETPrev, SETHigh)
                End If
                ' High takes column 3 of row 5; column 2 of the same row is painted last, for
                ' Open.
                .RefreshFontColor(5, 3, fColor)
                ' Low has its own zero test, so a Low of 0 and a nonzero High are coloured
                ' independently of each other.
                If SETLow = 0 Then
                    fColor = .NoChgColor
                Else
                    ' Low is compared against Prev in the same way as High. The code sets no order
                    ' between High, Low and Prev, so a Low above Prev is coloured as a High above
                    ' Prev would be.
                    fColor = .GetCompareColor(SETPrev, SETLow)
                End If
                ' Low lives in the next row of the block (row 7, column 1), not beside High.
                .RefreshFontColor(7, 1, fColor)
                ' Open is checked last here but goes to the middle cell of row 5, between Prev and
                ' High.
                If SETOpen = 0 Then
                    ' At this point fColor still holds Low's colour; it is overwritten before
                    ' (5,2) is painted.
                    fColor = .NoChgColor
                Else
                    ' With SETPrev 1600 and SETOpen 1598, the colour comes from comparing 1598
                    ' against 1600.
                    fColor = .GetCompareColor(SETPrev, SETOpen)
                End If
                ' Painting Open after Low has no effect on the result, because each call targets a
                ' fixed cell.
                .RefreshFontColor(5, 2, fColor)
                ' PE and PBV are always shown in ValueColor, whatever their size or sign.
                .RefreshFontColor(7, 2, .ValueColor)
                ' PBV in (7,3) takes the same fixed colour as PE in (7,2).
                .RefreshFontColor(7, 3, .ValueColor)

                ' Deals and volume use VolumeColor, and traded value uses ValueColor. The same
                ' three-cell pattern repeats in every block at row b+6.
                .RefreshFontColor(9, 1, .VolumeColor)
                ' Traded value, between deals and volume, is the one ValueColor cell in row 9.
                .RefreshFontColor(9, 2, .ValueColor)
                ' Volume in (9,3) matches deals in (9,1).
                .RefreshFontColor(9, 3, .VolumeColor)

                ' The colours of the count rows are fixed by category (up, unchanged or down).
                ' They do not depend on the value, so an N/A cell still takes the category colour.
                .RefreshFontColor(11, 1, .UpColor)
                ' The unchanged row is 12, between up in 11 and down in 13, whatever order the
                ' values were set in.
                .RefreshFontColor(12, 1, .NoChgColor)
                ' The down row closes the block at b+10 = 13.
                .RefreshFontColor(13, 1, .DownColor)

                ' Column 3 repeats the same three colours for the volumes, row for row.
                .RefreshFontColor(11, 3, .UpColor)
                .RefreshFontColor(12, 3, .NoChgColor)
                .RefreshFontColor(13, 3, .DownColor)

                ' SET50 block: 3 + 13 gives its first row, 16, and each SET cell (r, c) maps to (r
                ' + 13, c) here. Its colour steps follow the SET order exactly.
                fColor = .GetCompareColor(0, SET50Chg)
                ' Level and change share the colour derived from SET50Chg.
                .RefreshFontColor(16, 1, fColor)
                .RefreshFontColor(16, 2, fColor)
                fColor = .GetCompareColor(0, SET50PChg)
                ' (16,3) is coloured from SET50PChg alone.
                .RefreshFontColor(16, 3, fColor)

                ' Prev sits at b+2 = 18, column 1.
                .RefreshFontColor(18, 1, .PrevColor)
                ' Zero test for High, as in the SET block.
                If SET50High = 0 Then
                    fColor = .NoChgColor
                Else
                    ' With SET50Prev 950 and SET50High 962.4, the colour comes from comparing
                    ' 962.4 against 950.
                    fColor = .GetCompareColor(SET50Prev, SET50High)
                End If
                ' High goes to (18,3).
                .RefreshFontColor(18, 3, fColor)
                If SET50Low = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SET50Prev, SET50Low)
                End If
                ' Low goes to b+4 = 20, column 1.
                .RefreshFontColor(20, 1, fColor)
                If SET50Open = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SET50Prev, SET50Open)
                End If
                ' Open is painted last into (18,2), between Prev and High.
                .RefreshFontColor(18, 2, fColor)

                ' The ratios in row 20, columns 2 and 3, take ValueColor.
                .RefreshFontColor(20, 2, .ValueColor)
                .RefreshFontColor(20, 3, .ValueColor)

                ' The totals row is b+6 = 22.
                .RefreshFontColor(22, 1, .VolumeColor)
                .RefreshFontColor(22, 2, .ValueColor)
                .RefreshFontColor(22, 3, .VolumeColor)

                ' The count rows start at b+8 = 24.
                .RefreshFontColor(24, 1, .UpColor)
                .RefreshFontColor(25, 1, .NoChgColor)
                .RefreshFontColor(26, 1, .DownColor)

                ' Column 3 of the same rows, for the volumes.
                .RefreshFontColor(24, 3, .UpColor)
                .RefreshFontColor(25, 3, .NoChgColor)
                .RefreshFontColor(26, 3, .DownColor)

                ' SET100 block: 16 + 13 = 29, so each SET50 cell maps here by adding 13 to the
                ' row.
                fColor = .GetCompareColor(0, SET100Chg)
                .RefreshFontColor(29, 1, fColor)
                .RefreshFontColor(29, 2, fColor)
                ' (29,3) is coloured from SET100PChg alone.
                fColor = .GetCompareColor(0, SET100PChg)
                .RefreshFontColor(29, 3, fColor)

                ' Prev sits at b+2 = 31.
                .RefreshFontColor(31, 1, .PrevColor)
                If SET100High = 0 Then
                    fColor = .NoChgColor
                Else
                    ' With SET100Prev 1000 and SET100High 1010, the colour comes from comparing
                    ' 1010 against 1000.
                    fColor = .GetCompareColor(SET100Prev, SET100High)
                End If
                .RefreshFontColor(31, 3, fColor)
                If SET100Low = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SET100Prev, SET100Low)
                End If
                ' Low goes to b+4 = 33, column 1.
                .RefreshFontColor(33, 1, fColor)
                If SET100Open = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SET100Prev, SET100Open)
                End If
                ' Open goes to (31,2).
                .RefreshFontColor(31, 2, fColor)

                ' The ratios of row 33 take ValueColor.
                .RefreshFontColor(33, 2, .ValueColor)
                .RefreshFontColor(33, 3, .ValueColor)

                ' The totals row is b+6 = 35.
                .RefreshFontColor(35, 1, .VolumeColor)
                .RefreshFontColor(35, 2, .ValueColor)
                .RefreshFontColor(35, 3, .VolumeColor)

                ' The count rows are 37 to 39.
                .RefreshFontColor(37, 1, .UpColor)
                .RefreshFontColor(38, 1, .NoChgColor)
                .RefreshFontColor(39, 1, .DownColor)

                ' Column 3 of the same rows, for the volumes.
                .RefreshFontColor(37, 3, .UpColor)
                .RefreshFontColor(38, 3, .NoChgColor)
                .RefreshFontColor(39, 3, .DownColor)

                ' MAI block, rows 42 to 52. Same colouring as SET, except the High colour is
                ' worked out before Prev's cell is painted; both calls only set colours, so the
                ' order between them has no effect.
                fColor = .GetCompareColor(0, MAIChg)
                ' MAI block: 29 + 13 = 42.
                .RefreshFontColor(42, 1, fColor)
                .RefreshFontColor(42, 2, fColor)
                fColor = .GetCompareColor(0, MAIPChg)
                .RefreshFontColor(42, 3, fColor)

                ' A zero High, Low or Open gets the neutral colour here too.
                If MAIHigh = 0 Then
                    ' The colour for a zero MAI High waits in fColor while (44,1) is painted with
                    ' PrevColor.
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(MAIPrev, MAIHigh)
                End If
                ' PrevColor is read from the grid directly, so fColor is untouched and still holds
                ' the High colour for the next call.
                .RefreshFontColor(44, 1, .PrevColor)
                ' High at (44,3) uses the colour worked out two statements earlier.
                .RefreshFontColor(44, 3, fColor)
                If MAILow = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(MAIPrev, MAILow)
                End If
                ' Low goes to (46,1).
                .RefreshFontColor(46, 1, fColor)
                If MAIOpen = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(MAIPrev, MAIOpen)
                End If
                ' Open goes to (44,2).
                .RefreshFontColor(44, 2, fColor)

                ' The ratios of row 46 take ValueColor.
                .RefreshFontColor(46, 2, .ValueColor)
                .RefreshFontColor(46, 3, .ValueColor)

                ' The totals row is 48.
                .RefreshFontColor(48, 1, .VolumeColor)
                .RefreshFontColor(48, 2, .ValueColor)
                .RefreshFontColor(48, 3, .VolumeColor)

                ' The count rows 50 to 52 take the category colours, even though their text,
                ' written below, is not replaced by N/A.
                .RefreshFontColor(50, 1, .UpColor)
                .RefreshFontColor(51, 1, .NoChgColor)
                .RefreshFontColor(52, 1, .DownColor)

                ' Column 3 of the same rows, for the volumes.
                .RefreshFontColor(50, 3, .UpColor)
                .RefreshFontColor(51, 3, .NoChgColor)
                .RefreshFontColor(52, 3, .DownColor)

                ' SETHD block, rows 55 to 65. Open, High and Low are checked in column order here,
                ' but land in the same cells as in the blocks above.
                fColor = .GetCompareColor(0, SETHDChg)
                ' SETHD block: 42 + 13 = 55.
                .RefreshFontColor(55, 1, fColor)
                .RefreshFontColor(55, 2, fColor)
                fColor = .GetCompareColor(0, SETHDPChg)
                .RefreshFontColor(55, 3, fColor)

                ' Prev sits at b+2 = 57.
                .RefreshFontColor(57, 1, .PrevColor)
                ' A zero Open gets the neutral colour, not a comparison with Prev.
                If SETHDOpen = 0 Then
                    ' In this block Open is tested first, then High and Low, matching the column
                    ' order of row 57 and then (59,1).
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETHDPrev, SETHDOpen)
                End If
                ' Open goes to (57,2).
                .RefreshFontColor(57, 2, fColor)
                If SETHDHigh = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETHDPrev, SETHDHigh)
                End If
                ' High goes to (57,3).
                .RefreshFontColor(57, 3, fColor)
                If SETHDLow = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETHDPrev, SETHDLow)
                End If
                ' Low goes to (59,1).
                .RefreshFontColor(59, 1, fColor)

                ' The ratios of row 59 take ValueColor.
                .RefreshFontColor(59, 2, .ValueColor)
                .RefreshFontColor(59, 3, .ValueColor)

                ' The totals row is 61.
                .RefreshFontColor(61, 1, .VolumeColor)
                .RefreshFontColor(61, 2, .ValueColor)
                .RefreshFontColor(61, 3, .VolumeColor)

                ' The count rows are 63 to 65.
                .RefreshFontColor(63, 1, .UpColor)
                .RefreshFontColor(64, 1, .NoChgColor)
                .RefreshFontColor(65, 1, .DownColor)

                ' Column 3 of the same rows, for the volumes.
                .RefreshFontColor(63, 3, .UpColor)
                .RefreshFontColor(64, 3, .NoChgColor)
                .RefreshFontColor(65, 3, .DownColor)

                ' The custom pattern always groups thousands and keeps two decimals. For example,
                ' 1234567.891 becomes "1,234,567.89", with separators taken from the current
                ' culture.
                .RefreshTextMatrix(3, 1, Format(SETIndex, "#,##0.00"))
                ' The sign is kept, so a change of -7.1 reads "-7.10".
                .RefreshTextMatrix(3, 2, Format(SETChg, "#,##0.00"))
                ' The percent change is written as a plain number with no percent sign added, so
                ' 0.85 reads "0.85".
                .RefreshTextMatrix(3, 3, Format(SETPChg, "#,##0.00"))

                ' The text for Prev, High, Low and Open must land in the same cells that were
                ' coloured above: (5,1), (5,3), (7,1) and (5,2).
                .RefreshTextMatrix(5, 1, Format(SETPrev, "#,##0.00"))
                ' The High text is written whether or not it is 0; at 0 it reads "0.00" in
                ' NoChgColor.
                .RefreshTextMatrix(5, 3, Format(SETHigh, "#,##0.00"))

                ' Low text goes to (7,1), the cell coloured from the Low comparison above.
                .RefreshTextMatrix(7, 1, Format(SETLow, "#,##0.00"))
                ' Open text goes to (5,2).
                .RefreshTextMatrix(5, 2, Format(SETOpen, "#,##0.00"))
                ' PE text goes to (7,2).
                .RefreshTextMatrix(7, 2, Format(SETPE, "#,##0.00"))
                ' PBV text goes to (7,3).
                .RefreshTextMatrix(7, 3, Format(SETPBV, "#,##0.00"))

                ' Deals and volume are shown without decimals, so any fraction is rounded. For
                ' example, 1234.6 becomes "1,235".
                .RefreshTextMatrix(9, 1, Format(SETDeals, "#,##0"))
                ' Value keeps two decimals, so 98765.4 reads "98,765.40".
                .RefreshTextMatrix(9, 2, Format(SETAccVal, "#,##0.00"))
                ' Volume is rounded in the same way as deals.
                .RefreshTextMatrix(9, 3, Format(SETAccVol, "#,##0"))

                ' A zero count is written as N/A instead of "0". The colour set earlier still
                ' applies.
                If SETUp = 0 Then
                    ' The literal text N/A is written; a nonzero SETUp replaces it at the next
                    ' refresh.
                    .RefreshTextMatrix(11, 1, "N/A")
                Else
                    ' A count of 15 reads "15", and 1203 reads "1,203".
                    .RefreshTextMatrix(11, 1, Format(SETUp, "#,##0"))
                End If
                If SETNoChg = 0 Then
                    .RefreshTextMatrix(12, 1, "N/A")
                Else
                    ' Each count row is tested on its own, so one row can read N/A while its
                    ' neighbours show numbers.
                    .RefreshTextMatrix(12, 1, Format(SETNoChg, "#,##0"))
                End If
                If SETDown = 0 Then
                    .RefreshTextMatrix(13, 1, "N/A")
                Else
                    .RefreshTextMatrix(13, 1, Format(SETDown, "#,##0"))
                End If

                ' Volumes in column 3 follow the same zero-to-N/A rule as the counts in column 1.
                If SETVolUp = 0 Then
                    ' The volume test is independent of the count test, so a row can show a count
                    ' in column 1 and N/A in column 3.
                    .RefreshTextMatrix(11, 3, "N/A")
                Else
                    .RefreshTextMatrix(11, 3, Format(SETVolUp, "#,##0"))
                End If
                If SETVolNoChg = 0 Then
                    .RefreshTextMatrix(12, 3, "N/A")
                Else
                    .RefreshTextMatrix(12, 3, Format(SETVolNoChg, "#,##0"))
                End If
                If SETVolDown = 0 Then
                    .RefreshTextMatrix(13, 3, "N/A")
                Else
                    .RefreshTextMatrix(13, 3, Format(SETVolDown, "#,##0"))
                End If

                ' Column 2 of rows 11 to 13 is drawn by the grid itself. It is called once per
                ' row, after columns 1 and 3 of that row have been written in this pass.
                .DrawCustomTextMatrix(11, 2)
                ' The unchanged row's middle cell.
                .DrawCustomTextMatrix(12, 2)
                ' The down row's middle cell, the last cell of the SET block.
                .DrawCustomTextMatrix(13, 2)

                ' SET50 level text, formatted with the same #,##0.00 pattern as SET.
                .RefreshTextMatrix(16, 1, Format(SET50Index, "#,##0.00"))
                .RefreshTextMatrix(16, 2, Format(SET50Chg, "#,##0.00"))
                .RefreshTextMatrix(16, 3, Format(SET50PChg, "#,##0.00"))

                ' Like SET, Prev and High share row 18, and Low drops to row 20 column 1.
                .RefreshTextMatrix(18, 1, Format(SET50Prev, "#,##0.00"))
                ' High text goes to (18,3), whatever its value.
                .RefreshTextMatrix(18, 3, Format(SET50High, "#,##0.00"))

                .RefreshTextMatrix(20, 1, Format(SET50Low, "#,##0.00"))
                ' Open text goes to (18,2).
                .RefreshTextMatrix(18, 2, Format(SET50Open, "#,##0.00"))
                .RefreshTextMatrix(20, 2, Format(SET50PE, "#,##0.00"))
                .RefreshTextMatrix(20, 3, Format(SET50PBV, "#,##0.00"))

                ' Deal count with no decimals.
                .RefreshTextMatrix(22, 1, Format(SET50Deals, "#,##0"))
                ' Value with two decimals.
                .RefreshTextMatrix(22, 2, Format(SET50AccVal, "#,##0.00"))
                ' Volume with no decimals.
                .RefreshTextMatrix(22, 3, Format(SET50AccVol, "#,##0"))

                ' The SET50 counts use FormatNumber with 0 decimals and a leading digit. Grouping
                ' and negative style follow the regional defaults, so the output can differ from
                ' the Format-based SET rows.
                If SET50Up = 0 Then
                    .RefreshTextMatrix(24, 1, "N/A")
                Else
                    ' FormatNumber with no decimals: 523 reads "523", and 1523.7 is rounded to
                    ' 1524 and grouped by the regional default.
                    .RefreshTextMatrix(24, 1, FormatNumber(SET50Up, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET50NoChg = 0 Then
                    .RefreshTextMatrix(25, 1, "N/A")
                Else
                    ' Unchanged count, with the same N/A rule.
                    .RefreshTextMatrix(25, 1, FormatNumber(SET50NoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET50Down = 0 Then
                    .RefreshTextMatrix(26, 1, "N/A")
                Else
                    ' Down count, with the same N/A rule.
                    .RefreshTextMatrix(26, 1, FormatNumber(SET50Down, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If SET50VolUp = 0 Then
                    .RefreshTextMatrix(24, 3, "N/A")
                Else
                    ' Up volume, formatted the same way as the counts.
                    .RefreshTextMatrix(24, 3, FormatNumber(SET50VolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET50VolNoChg = 0 Then
                    .RefreshTextMatrix(25, 3, "N/A")
                Else
                    .RefreshTextMatrix(25, 3, FormatNumber(SET50VolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET50VolDown = 0 Then
                    .RefreshTextMatrix(26, 3, "N/A")
                Else
                    .RefreshTextMatrix(26, 3, FormatNumber(SET50VolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 24 to 26 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(24, 2)
                .DrawCustomTextMatrix(25, 2)
                .DrawCustomTextMatrix(26, 2)

                ' SET100 text follows the SET50 layout, shifted down 13 rows.
                .RefreshTextMatrix(29, 1, Format(SET100Index, "#,##0.00"))
                .RefreshTextMatrix(29, 2, Format(SET100Chg, "#,##0.00"))
                .RefreshTextMatrix(29, 3, Format(SET100PChg, "#,##0.00"))

                .RefreshTextMatrix(31, 1, Format(SET100Prev, "#,##0.00"))
                ' High text goes to (31,3).
                .RefreshTextMatrix(31, 3, Format(SET100High, "#,##0.00"))

                .RefreshTextMatrix(33, 1, Format(SET100Low, "#,##0.00"))
                ' Open text goes to (31,2).
                .RefreshTextMatrix(31, 2, Format(SET100Open, "#,##0.00"))
                .RefreshTextMatrix(33, 2, Format(SET100PE, "#,##0.00"))
                .RefreshTextMatrix(33, 3, Format(SET100PBV, "#,##0.00"))

                ' Deal count with no decimals.
                .RefreshTextMatrix(35, 1, Format(SET100Deals, "#,##0"))
                .RefreshTextMatrix(35, 2, Format(SET100AccVal, "#,##0.00"))
                .RefreshTextMatrix(35, 3, Format(SET100AccVol, "#,##0"))

                ' SET100 counts use the same zero-to-N/A rule and FormatNumber style as SET50.
                If SET100Up = 0 Then
                    .RefreshTextMatrix(37, 1, "N/A")
                Else
                    ' The same FormatNumber arguments as the SET50 counts.
                    .RefreshTextMatrix(37, 1, FormatNumber(SET100Up, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET100NoChg = 0 Then
                    .RefreshTextMatrix(38, 1, "N/A")
                Else
                    .RefreshTextMatrix(38, 1, FormatNumber(SET100NoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET100Down = 0 Then
                    .RefreshTextMatrix(39, 1, "N/A")
                Else
                    .RefreshTextMatrix(39, 1, FormatNumber(SET100Down, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If SET100VolUp = 0 Then
                    .RefreshTextMatrix(37, 3, "N/A")
                Else
                    ' Up volume, formatted the same way as the counts.
                    .RefreshTextMatrix(37, 3, FormatNumber(SET100VolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET100VolNoChg = 0 Then
                    .RefreshTextMatrix(38, 3, "N/A")
                Else
                    .RefreshTextMatrix(38, 3, FormatNumber(SET100VolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SET100VolDown = 0 Then
                    .RefreshTextMatrix(39, 3, "N/A")
                Else
                    .RefreshTextMatrix(39, 3, FormatNumber(SET100VolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 37 to 39 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(37, 2)
                .DrawCustomTextMatrix(38, 2)
                .DrawCustomTextMatrix(39, 2)

                ' MAI text is written in a different order from the other blocks (level, totals,
                ' counts, then prices). Each call targets a fixed cell, so the final grid is the
                ' same.
                .RefreshTextMatrix(42, 1, Format(MAIIndex, "#,##0.00"))
                ' The MAI change text; its colour was set from the same value above.
                .RefreshTextMatrix(42, 2, Format(MAIChg, "#,##0.00"))
                .RefreshTextMatrix(42, 3, Format(MAIPChg, "#,##0.00"))

                ' Totals are written before the prices; deals of 1234.6 read "1,235".
                .RefreshTextMatrix(48, 1, Format(MAIDeals, "#,##0"))
                .RefreshTextMatrix(48, 2, Format(MAIAccVal, "#,##0.00"))
                .RefreshTextMatrix(48, 3, Format(MAIAccVol, "#,##0"))

                ' No N/A check for MAI: a zero count or volume is written as "0".
                .RefreshTextMatrix(50, 1, Format(MAIUp, "#,##0"))
                ' A MAINoChg of 0 reads "0" in NoChgColor.
                .RefreshTextMatrix(51, 1, Format(MAINoChg, "#,##0"))
                .RefreshTextMatrix(52, 1, Format(MAIDown, "#,##0"))

                ' The volumes go to column 3 of rows 50 to 52, with no N/A test.
                .RefreshTextMatrix(50, 3, Format(MAIVolUp, "#,##0"))
                .RefreshTextMatrix(51, 3, Format(MAIVolNoChg, "#,##0"))
                .RefreshTextMatrix(52, 3, Format(MAIVolDown, "#,##0"))

                ' MAI prices go to rows 44 and 46, in the same cell pattern as the other blocks.
                .RefreshTextMatrix(44, 1, Format(MAIPrev, "#,##0.00"))
                ' High text goes to (44,3).
                .RefreshTextMatrix(44, 3, Format(MAIHigh, "#,##0.00"))

                ' Low text goes to (46,1).
                .RefreshTextMatrix(46, 1, Format(MAILow, "#,##0.00"))
                ' Open text goes to (44,2).
                .RefreshTextMatrix(44, 2, Format(MAIOpen, "#,##0.00"))
                .RefreshTextMatrix(46, 2, Format(MAIPE, "#,##0.00"))
                .RefreshTextMatrix(46, 3, Format(MAIPBV, "#,##0.00"))
                ' Column 2 of rows 50 to 52 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(50, 2)
                .DrawCustomTextMatrix(51, 2)
                .DrawCustomTextMatrix(52, 2)

                ' From this block on, every figure goes through FormatNumber. Two decimals are
                ' used for prices, ratios and value, and none for deals, volumes and counts.
                ' Grouping and negative style are the regional defaults.
                .RefreshTextMatrix(55, 1, FormatNumber(SETHDIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                ' FormatNumber with two decimals and a leading digit, so a change of 0.5 reads
                ' "0.50" rather than ".50".
                .RefreshTextMatrix(55, 2, FormatNumber(SETHDChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(55, 3, FormatNumber(SETHDPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(57, 1, FormatNumber(SETHDPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                ' Open text is written even when it is 0, a case in which the colour above is
                ' NoChgColor.
                .RefreshTextMatrix(57, 2, FormatNumber(SETHDOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(57, 3, FormatNumber(SETHDHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(59, 1, FormatNumber(SETHDLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(59, 2, FormatNumber(SETHDPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(59, 3, FormatNumber(SETHDPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' Deal count with no decimals.
                .RefreshTextMatrix(61, 1, FormatNumber(SETHDDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                ' Value with two decimals.
                .RefreshTextMatrix(61, 2, FormatNumber(SETHDAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(61, 3, FormatNumber(SETHDAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' A zero SETHD count or volume is written as N/A.
                If SETHDUp = 0 Then
                    .RefreshTextMatrix(63, 1, "N/A")
                Else
                    ' Up count written with no decimals once it is known to be nonzero.
                    .RefreshTextMatrix(63, 1, FormatNumber(SETHDUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETHDNoChg = 0 Then
                    .RefreshTextMatrix(64, 1, "N/A")
                Else
                    .RefreshTextMatrix(64, 1, FormatNumber(SETHDNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETHDDown = 0 Then
                    .RefreshTextMatrix(65, 1, "N/A")
                Else
                    .RefreshTextMatrix(65, 1, FormatNumber(SETHDDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If SETHDVolUp = 0 Then
                    .RefreshTextMatrix(63, 3, "N/A")
                Else
                    .RefreshTextMatrix(63, 3, FormatNumber(SETHDVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETHDVolNoChg = 0 Then
                    .RefreshTextMatrix(64, 3, "N/A")
                Else
                    .RefreshTextMatrix(64, 3, FormatNumber(SETHDVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETHDVolDown = 0 Then
                    .RefreshTextMatrix(65, 3, "N/A")
                Else
                    .RefreshTextMatrix(65, 3, FormatNumber(SETHDVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 63 to 65 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(63, 2)
                .DrawCustomTextMatrix(64, 2)
                .DrawCustomTextMatrix(65, 2)

                ' sSET block, rows 68 to 78. It has the same layout, colour rules and N/A rules as
                ' SETHD.
                fColor = .GetCompareColor(0, sSETChg)
                ' sSET block: 55 + 13 = 68.
                .RefreshFontColor(68, 1, fColor)
                .RefreshFontColor(68, 2, fColor)
                fColor = .GetCompareColor(0, sSETPChg)
                .RefreshFontColor(68, 3, fColor)

                ' Prev sits at b+2 = 70.
                .RefreshFontColor(70, 1, .PrevColor)
                ' A zero Open, High or Low gets the neutral colour.
                If sSETOpen = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(sSETPrev, sSETOpen)
                End If
                ' Open goes to (70,2).
                .RefreshFontColor(70, 2, fColor)
                If sSETHigh = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(sSETPrev, sSETHigh)
                End If
                ' High goes to (70,3).
                .RefreshFontColor(70, 3, fColor)
                If sSETLow = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(sSETPrev, sSETLow)
                End If
                ' Low goes to (72,1).
                .RefreshFontColor(72, 1, fColor)

                .RefreshFontColor(72, 2, .ValueColor)
                .RefreshFontColor(72, 3, .ValueColor)

                .RefreshFontColor(74, 1, .VolumeColor)
                .RefreshFontColor(74, 2, .ValueColor)
                .RefreshFontColor(74, 3, .VolumeColor)

                .RefreshFontColor(76, 1, .UpColor)
                .RefreshFontColor(77, 1, .NoChgColor)
                .RefreshFontColor(78, 1, .DownColor)

                .RefreshFontColor(76, 3, .UpColor)
                .RefreshFontColor(77, 3, .NoChgColor)
                .RefreshFontColor(78, 3, .DownColor)

                ' From here on, the sSET text uses the same FormatNumber arguments as SETHD.
                .RefreshTextMatrix(68, 1, FormatNumber(sSETIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(68, 2, FormatNumber(sSETChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(68, 3, FormatNumber(sSETPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(70, 1, FormatNumber(sSETPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(70, 2, FormatNumber(sSETOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(70, 3, FormatNumber(sSETHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(72, 1, FormatNumber(sSETLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(72, 2, FormatNumber(sSETPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(72, 3, FormatNumber(sSETPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' Deal count with no decimals.
                .RefreshTextMatrix(74, 1, FormatNumber(sSETDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(74, 2, FormatNumber(sSETAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(74, 3, FormatNumber(sSETAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' A zero count or volume is written as N/A.
                If sSETUp = 0 Then
                    .RefreshTextMatrix(76, 1, "N/A")
                Else
                    ' Up count written with no decimals once it is known to be nonzero.
                    .RefreshTextMatrix(76, 1, FormatNumber(sSETUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If sSETNoChg = 0 Then
                    .RefreshTextMatrix(77, 1, "N/A")
                Else
                    .RefreshTextMatrix(77, 1, FormatNumber(sSETNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If sSETDown = 0 Then
                    .RefreshTextMatrix(78, 1, "N/A")
                Else
                    .RefreshTextMatrix(78, 1, FormatNumber(sSETDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If sSETVolUp = 0 Then
                    .RefreshTextMatrix(76, 3, "N/A")
                Else
                    .RefreshTextMatrix(76, 3, FormatNumber(sSETVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If sSETVolNoChg = 0 Then
                    .RefreshTextMatrix(77, 3, "N/A")
                Else
                    .RefreshTextMatrix(77, 3, FormatNumber(sSETVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If sSETVolDown = 0 Then
                    .RefreshTextMatrix(78, 3, "N/A")
                Else
                    .RefreshTextMatrix(78, 3, FormatNumber(sSETVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 76 to 78 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(76, 2)
                .DrawCustomTextMatrix(77, 2)
                .DrawCustomTextMatrix(78, 2)

                ' SETCLMV block, rows 81 to 91. It has the same layout, colour rules and N/A rules
                ' as SETHD.
                fColor = .GetCompareColor(0, SETCLMVChg)
                ' SETCLMV block: 68 + 13 = 81.
                .RefreshFontColor(81, 1, fColor)
                .RefreshFontColor(81, 2, fColor)
                fColor = .GetCompareColor(0, SETCLMVPChg)
                .RefreshFontColor(81, 3, fColor)

                ' Prev sits at b+2 = 83.
                .RefreshFontColor(83, 1, .PrevColor)
                If SETCLMVOpen = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETCLMVPrev, SETCLMVOpen)
                End If
                ' Open goes to (83,2).
                .RefreshFontColor(83, 2, fColor)
                If SETCLMVHigh = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETCLMVPrev, SETCLMVHigh)
                End If
                ' High goes to (83,3).
                .RefreshFontColor(83, 3, fColor)
                If SETCLMVLow = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETCLMVPrev, SETCLMVLow)
                End If
                ' Low goes to (85,1).
                .RefreshFontColor(85, 1, fColor)

                .RefreshFontColor(85, 2, .ValueColor)
                .RefreshFontColor(85, 3, .ValueColor)

                .RefreshFontColor(87, 1, .VolumeColor)
                .RefreshFontColor(87, 2, .ValueColor)
                .RefreshFontColor(87, 3, .VolumeColor)

                .RefreshFontColor(89, 1, .UpColor)
                .RefreshFontColor(90, 1, .NoChgColor)
                .RefreshFontColor(91, 1, .DownColor)

                .RefreshFontColor(89, 3, .UpColor)
                .RefreshFontColor(90, 3, .NoChgColor)
                .RefreshFontColor(91, 3, .DownColor)

                ' SETCLMV text, in the same cell order as sSET.
                .RefreshTextMatrix(81, 1, FormatNumber(SETCLMVIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(81, 2, FormatNumber(SETCLMVChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(81, 3, FormatNumber(SETCLMVPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(83, 1, FormatNumber(SETCLMVPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(83, 2, FormatNumber(SETCLMVOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(83, 3, FormatNumber(SETCLMVHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(85, 1, FormatNumber(SETCLMVLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(85, 2, FormatNumber(SETCLMVPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(85, 3, FormatNumber(SETCLMVPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' Deal count with no decimals.
                .RefreshTextMatrix(87, 1, FormatNumber(SETCLMVDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(87, 2, FormatNumber(SETCLMVAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(87, 3, FormatNumber(SETCLMVAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' A zero count or volume is written as N/A.
                If SETCLMVUp = 0 Then
                    .RefreshTextMatrix(89, 1, "N/A")
                Else
                    ' Up count written with no decimals once it is known to be nonzero.
                    .RefreshTextMatrix(89, 1, FormatNumber(SETCLMVUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETCLMVNoChg = 0 Then
                    .RefreshTextMatrix(90, 1, "N/A")
                Else
                    .RefreshTextMatrix(90, 1, FormatNumber(SETCLMVNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETCLMVDown = 0 Then
                    .RefreshTextMatrix(91, 1, "N/A")
                Else
                    .RefreshTextMatrix(91, 1, FormatNumber(SETCLMVDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If SETCLMVVolUp = 0 Then
                    .RefreshTextMatrix(89, 3, "N/A")
                Else
                    .RefreshTextMatrix(89, 3, FormatNumber(SETCLMVVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETCLMVVolNoChg = 0 Then
                    .RefreshTextMatrix(90, 3, "N/A")
                Else
                    .RefreshTextMatrix(90, 3, FormatNumber(SETCLMVVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETCLMVVolDown = 0 Then
                    .RefreshTextMatrix(91, 3, "N/A")
                Else
                    .RefreshTextMatrix(91, 3, FormatNumber(SETCLMVVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 89 to 91 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(89, 2)
                .DrawCustomTextMatrix(90, 2)
                .DrawCustomTextMatrix(91, 2)

                ' SETTHSI block, rows 94 to 104. It is the last block that is always drawn.
                fColor = .GetCompareColor(0, SETTHSIChg)
                ' SETTHSI block: 81 + 13 = 94.
                .RefreshFontColor(94, 1, fColor)
                .RefreshFontColor(94, 2, fColor)
                fColor = .GetCompareColor(0, SETTHSIPChg)
                .RefreshFontColor(94, 3, fColor)

                ' Prev sits at b+2 = 96.
                .RefreshFontColor(96, 1, .PrevColor)
                If SETTHSIOpen = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETTHSIPrev, SETTHSIOpen)
                End If
                ' Open goes to (96,2).
                .RefreshFontColor(96, 2, fColor)
                If SETTHSIHigh = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETTHSIPrev, SETTHSIHigh)
                End If
                ' High goes to (96,3).
                .RefreshFontColor(96, 3, fColor)
                If SETTHSILow = 0 Then
                    fColor = .NoChgColor
                Else
                    fColor = .GetCompareColor(SETTHSIPrev, SETTHSILow)
                End If
                ' Low goes to (98,1).
                .RefreshFontColor(98, 1, fColor)

                .RefreshFontColor(98, 2, .ValueColor)
                .RefreshFontColor(98, 3, .ValueColor)

                .RefreshFontColor(100, 1, .VolumeColor)
                .RefreshFontColor(100, 2, .ValueColor)
                .RefreshFontColor(100, 3, .VolumeColor)

                .RefreshFontColor(102, 1, .UpColor)
                .RefreshFontColor(103, 1, .NoChgColor)
                .RefreshFontColor(104, 1, .DownColor)

                .RefreshFontColor(102, 3, .UpColor)
                .RefreshFontColor(103, 3, .NoChgColor)
                .RefreshFontColor(104, 3, .DownColor)

                ' SETTHSI text, in the same cell order as the blocks above.
                .RefreshTextMatrix(94, 1, FormatNumber(SETTHSIIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(94, 2, FormatNumber(SETTHSIChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(94, 3, FormatNumber(SETTHSIPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(96, 1, FormatNumber(SETTHSIPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(96, 2, FormatNumber(SETTHSIOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(96, 3, FormatNumber(SETTHSIHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                .RefreshTextMatrix(98, 1, FormatNumber(SETTHSILow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(98, 2, FormatNumber(SETTHSIPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(98, 3, FormatNumber(SETTHSIPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' Deal count with no decimals.
                .RefreshTextMatrix(100, 1, FormatNumber(SETTHSIDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(100, 2, FormatNumber(SETTHSIAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .RefreshTextMatrix(100, 3, FormatNumber(SETTHSIAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                ' A zero count or volume is written as N/A.
                If SETTHSIUp = 0 Then
                    .RefreshTextMatrix(102, 1, "N/A")
                Else
                    ' Up count written with no decimals once it is known to be nonzero.
                    .RefreshTextMatrix(102, 1, FormatNumber(SETTHSIUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETTHSINoChg = 0 Then
                    .RefreshTextMatrix(103, 1, "N/A")
                Else
                    .RefreshTextMatrix(103, 1, FormatNumber(SETTHSINoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETTHSIDown = 0 Then
                    .RefreshTextMatrix(104, 1, "N/A")
                Else
                    .RefreshTextMatrix(104, 1, FormatNumber(SETTHSIDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If

                If SETTHSIVolUp = 0 Then
                    .RefreshTextMatrix(102, 3, "N/A")
                Else
                    .RefreshTextMatrix(102, 3, FormatNumber(SETTHSIVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETTHSIVolNoChg = 0 Then
                    .RefreshTextMatrix(103, 3, "N/A")
                Else
                    .RefreshTextMatrix(103, 3, FormatNumber(SETTHSIVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                If SETTHSIVolDown = 0 Then
                    .RefreshTextMatrix(104, 3, "N/A")
                Else
                    .RefreshTextMatrix(104, 3, FormatNumber(SETTHSIVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                End If
                ' Column 2 of rows 102 to 104 is left to the grid's custom drawing.
                .DrawCustomTextMatrix(102, 2)
                .DrawCustomTextMatrix(103, 2)
                .DrawCustomTextMatrix(104, 2)

                ' The SETWB block (rows 107 to 117) is drawn only when the grid reports support.
                ' When bSupportSetWB is false, none of those cells are coloured or written.
                If .bSupportSetWB Then
                    ' SETWB block: 94 + 13 = 107. Its colour steps repeat those of the SETTHSI
                    ' block.
                    fColor = .GetCompareColor(0, SETWBChg)
                    .RefreshFontColor(107, 1, fColor)
                    .RefreshFontColor(107, 2, fColor)
                    fColor = .GetCompareColor(0, SETWBPChg)
                    .RefreshFontColor(107, 3, fColor)

                    ' Prev sits at b+2 = 109.
                    .RefreshFontColor(109, 1, .PrevColor)
                    ' A zero Open, High or Low gets the neutral colour.
                    If SETWBOpen = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SETWBPrev, SETWBOpen)
                    End If
                    ' Open goes to (109,2).
                    .RefreshFontColor(109, 2, fColor)
                    If SETWBHigh = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SETWBPrev, SETWBHigh)
                    End If
                    ' High goes to (109,3).
                    .RefreshFontColor(109, 3, fColor)
                    If SETWBLow = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SETWBPrev, SETWBLow)
                    End If
                    ' Low goes to (111,1).
                    .RefreshFontColor(111, 1, fColor)

                    .RefreshFontColor(111, 2, .ValueColor)
                    .RefreshFontColor(111, 3, .ValueColor)

                    .RefreshFontColor(113, 1, .VolumeColor)
                    .RefreshFontColor(113, 2, .ValueColor)
                    .RefreshFontColor(113, 3, .VolumeColor)

                    .RefreshFontColor(115, 1, .UpColor)
                    .RefreshFontColor(116, 1, .NoChgColor)
                    .RefreshFontColor(117, 1, .DownColor)

                    .RefreshFontColor(115, 3, .UpColor)
                    .RefreshFontColor(116, 3, .NoChgColor)
                    .RefreshFontColor(117, 3, .DownColor)

                    ' SETWB text, written only inside the support check above.
                    .RefreshTextMatrix(107, 1, FormatNumber(SETWBIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(107, 2, FormatNumber(SETWBChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(107, 3, FormatNumber(SETWBPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(109, 1, FormatNumber(SETWBPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(109, 2, FormatNumber(SETWBOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(109, 3, FormatNumber(SETWBHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(111, 1, FormatNumber(SETWBLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(111, 2, FormatNumber(SETWBPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(111, 3, FormatNumber(SETWBPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' Deal count with no decimals.
                    .RefreshTextMatrix(113, 1, FormatNumber(SETWBDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(113, 2, FormatNumber(SETWBAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(113, 3, FormatNumber(SETWBAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' A zero count or volume is written as N/A.
                    If SETWBUp = 0 Then
                        .RefreshTextMatrix(115, 1, "N/A")
                    Else
                        ' Up count written with no decimals once it is known to be nonzero.
                        .RefreshTextMatrix(115, 1, FormatNumber(SETWBUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SETWBNoChg = 0 Then
                        .RefreshTextMatrix(116, 1, "N/A")
                    Else
                        .RefreshTextMatrix(116, 1, FormatNumber(SETWBNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SETWBDown = 0 Then
                        .RefreshTextMatrix(117, 1, "N/A")
                    Else
                        .RefreshTextMatrix(117, 1, FormatNumber(SETWBDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If

                    If SETWBVolUp = 0 Then
                        .RefreshTextMatrix(115, 3, "N/A")
                    Else
                        .RefreshTextMatrix(115, 3, FormatNumber(SETWBVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SETWBVolNoChg = 0 Then
                        .RefreshTextMatrix(116, 3, "N/A")
                    Else
                        .RefreshTextMatrix(116, 3, FormatNumber(SETWBVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SETWBVolDown = 0 Then
                        .RefreshTextMatrix(117, 3, "N/A")
                    Else
                        .RefreshTextMatrix(117, 3, FormatNumber(SETWBVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    ' Column 2 of rows 115 to 117 is left to the grid's custom drawing.
                    .DrawCustomTextMatrix(115, 2)
                    .DrawCustomTextMatrix(116, 2)
                    .DrawCustomTextMatrix(117, 2)
                End If


                ' This flag is not read through the grid (there is no leading dot), unlike
                ' bSupportSetWB. When it is false, rows 120 to 130 are left as they were.
                If bIsSupportSET50FF Then
                    ' SET50FF block: 107 + 13 = 120. This block is drawn even when the SETWB block
                    ' above was skipped, because the two flags are tested separately.
                    fColor = .GetCompareColor(0, SET50FFChg)
                    .RefreshFontColor(120, 1, fColor)
                    .RefreshFontColor(120, 2, fColor)
                    fColor = .GetCompareColor(0, SET50FFPChg)
                    .RefreshFontColor(120, 3, fColor)

                    ' Prev sits at b+2 = 122.
                    .RefreshFontColor(122, 1, .PrevColor)
                    ' A zero Open, High or Low gets the neutral colour.
                    If SET50FFOpen = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET50FFPrev, SET50FFOpen)
                    End If
                    ' Open goes to (122,2).
                    .RefreshFontColor(122, 2, fColor)
                    If SET50FFHigh = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET50FFPrev, SET50FFHigh)
                    End If
                    ' High goes to (122,3).
                    .RefreshFontColor(122, 3, fColor)
                    If SET50FFLow = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET50FFPrev, SET50FFLow)
                    End If
                    ' Low goes to (124,1).
                    .RefreshFontColor(124, 1, fColor)

                    .RefreshFontColor(124, 2, .ValueColor)
                    .RefreshFontColor(124, 3, .ValueColor)

                    .RefreshFontColor(126, 1, .VolumeColor)
                    .RefreshFontColor(126, 2, .ValueColor)
                    .RefreshFontColor(126, 3, .VolumeColor)

                    .RefreshFontColor(128, 1, .UpColor)
                    .RefreshFontColor(129, 1, .NoChgColor)
                    .RefreshFontColor(130, 1, .DownColor)

                    .RefreshFontColor(128, 3, .UpColor)
                    .RefreshFontColor(129, 3, .NoChgColor)
                    .RefreshFontColor(130, 3, .DownColor)

                    ' SET50FF text, in the same cell order as the blocks above.
                    .RefreshTextMatrix(120, 1, FormatNumber(SET50FFIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(120, 2, FormatNumber(SET50FFChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(120, 3, FormatNumber(SET50FFPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(122, 1, FormatNumber(SET50FFPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(122, 2, FormatNumber(SET50FFOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(122, 3, FormatNumber(SET50FFHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(124, 1, FormatNumber(SET50FFLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(124, 2, FormatNumber(SET50FFPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(124, 3, FormatNumber(SET50FFPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' Deal count with no decimals.
                    .RefreshTextMatrix(126, 1, FormatNumber(SET50FFDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(126, 2, FormatNumber(SET50FFAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(126, 3, FormatNumber(SET50FFAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' A zero count or volume is written as N/A.
                    If SET50FFUp = 0 Then
                        .RefreshTextMatrix(128, 1, "N/A")
                    Else
                        ' Up count written with no decimals once it is known to be nonzero.
                        .RefreshTextMatrix(128, 1, FormatNumber(SET50FFUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET50FFNoChg = 0 Then
                        .RefreshTextMatrix(129, 1, "N/A")
                    Else
                        .RefreshTextMatrix(129, 1, FormatNumber(SET50FFNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET50FFDown = 0 Then
                        .RefreshTextMatrix(130, 1, "N/A")
                    Else
                        .RefreshTextMatrix(130, 1, FormatNumber(SET50FFDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If

                    If SET50FFVolUp = 0 Then
                        .RefreshTextMatrix(128, 3, "N/A")
                    Else
                        .RefreshTextMatrix(128, 3, FormatNumber(SET50FFVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET50FFVolNoChg = 0 Then
                        .RefreshTextMatrix(129, 3, "N/A")
                    Else
                        .RefreshTextMatrix(129, 3, FormatNumber(SET50FFVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET50FFVolDown = 0 Then
                        .RefreshTextMatrix(130, 3, "N/A")
                    Else
                        .RefreshTextMatrix(130, 3, FormatNumber(SET50FFVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    ' Column 2 of rows 128 to 130 is left to the grid's custom drawing.
                    .DrawCustomTextMatrix(128, 2)
                    .DrawCustomTextMatrix(129, 2)
                    .DrawCustomTextMatrix(130, 2)
                End If

                ' This flag is also read outside the grid. When it is false, rows 133 to 143 are
                ' left as they were.
                If bIsSupportSET100FF Then
                    ' SET100FF block: 120 + 13 = 133, the last block. It does not depend on the
                    ' SET50FF flag.
                    fColor = .GetCompareColor(0, SET100FFChg)
                    .RefreshFontColor(133, 1, fColor)
                    .RefreshFontColor(133, 2, fColor)
                    fColor = .GetCompareColor(0, SET100FFPChg)
                    .RefreshFontColor(133, 3, fColor)

                    ' Prev sits at b+2 = 135.
                    .RefreshFontColor(135, 1, .PrevColor)
                    ' A zero Open, High or Low gets the neutral colour.
                    If SET100FFOpen = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET100FFPrev, SET100FFOpen)
                    End If
                    ' Open goes to (135,2).
                    .RefreshFontColor(135, 2, fColor)
                    If SET100FFHigh = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET100FFPrev, SET100FFHigh)
                    End If
                    ' High goes to (135,3).
                    .RefreshFontColor(135, 3, fColor)
                    If SET100FFLow = 0 Then
                        fColor = .NoChgColor
                    Else
                        fColor = .GetCompareColor(SET100FFPrev, SET100FFLow)
                    End If
                    ' Low goes to (137,1).
                    .RefreshFontColor(137, 1, fColor)

                    .RefreshFontColor(137, 2, .ValueColor)
                    .RefreshFontColor(137, 3, .ValueColor)

                    .RefreshFontColor(139, 1, .VolumeColor)
                    .RefreshFontColor(139, 2, .ValueColor)
                    .RefreshFontColor(139, 3, .VolumeColor)

                    .RefreshFontColor(141, 1, .UpColor)
                    .RefreshFontColor(142, 1, .NoChgColor)
                    .RefreshFontColor(143, 1, .DownColor)

                    .RefreshFontColor(141, 3, .UpColor)
                    .RefreshFontColor(142, 3, .NoChgColor)
                    .RefreshFontColor(143, 3, .DownColor)

                    ' SET100FF text, in the same cell order as the blocks above.
                    .RefreshTextMatrix(133, 1, FormatNumber(SET100FFIndex, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(133, 2, FormatNumber(SET100FFChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(133, 3, FormatNumber(SET100FFPChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(135, 1, FormatNumber(SET100FFPrev, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(135, 2, FormatNumber(SET100FFOpen, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(135, 3, FormatNumber(SET100FFHigh, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    .RefreshTextMatrix(137, 1, FormatNumber(SET100FFLow, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(137, 2, FormatNumber(SET100FFPE, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(137, 3, FormatNumber(SET100FFPBV, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' Deal count with no decimals.
                    .RefreshTextMatrix(139, 1, FormatNumber(SET100FFDeals, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(139, 2, FormatNumber(SET100FFAccVal, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    .RefreshTextMatrix(139, 3, FormatNumber(SET100FFAccVol, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))

                    ' A zero count or volume is written as N/A.
                    If SET100FFUp = 0 Then
                        .RefreshTextMatrix(141, 1, "N/A")
                    Else
                        ' Up count written with no decimals once it is known to be nonzero.
                        .RefreshTextMatrix(141, 1, FormatNumber(SET100FFUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET100FFNoChg = 0 Then
                        .RefreshTextMatrix(142, 1, "N/A")
                    Else
                        .RefreshTextMatrix(142, 1, FormatNumber(SET100FFNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET100FFDown = 0 Then
                        .RefreshTextMatrix(143, 1, "N/A")
                    Else
                        .RefreshTextMatrix(143, 1, FormatNumber(SET100FFDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If

                    If SET100FFVolUp = 0 Then
                        .RefreshTextMatrix(141, 3, "N/A")
                    Else
                        .RefreshTextMatrix(141, 3, FormatNumber(SET100FFVolUp, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET100FFVolNoChg = 0 Then
                        .RefreshTextMatrix(142, 3, "N/A")
                    Else
                        .RefreshTextMatrix(142, 3, FormatNumber(SET100FFVolNoChg, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    If SET100FFVolDown = 0 Then
                        .RefreshTextMatrix(143, 3, "N/A")
                    Else
                        .RefreshTextMatrix(143, 3, FormatNumber(SET100FFVolDown, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                    End If
                    ' Column 2 of rows 141 to 143 is left to the grid's custom drawing.
                    .DrawCustomTextMatrix(141, 2)
                    .DrawCustomTextMatrix(142, 2)
                    ' This is the last cell drawn by the method; a throw at any earlier call
                    ' leaves it and the cells after that call unchanged.
                    .DrawCustomTextMatrix(143, 2)
                End If

            End With

        Catch ex As Exception
            ' The error is logged under this class's full type name, not the method name, and is
            ' not rethrown. The caller gets no sign that the repaint stopped partway.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
