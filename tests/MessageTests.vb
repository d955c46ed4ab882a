Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' BroadcastMsg.Message: the type before the first comma, the body split by ";" (by "#" for NH), every name a
''' reader uses at its field.
''' </summary>
Public Class MessageTests

    <Fact>
    Public Sub LE_FieldsByEveryName()
        ' One Message is reused for every line below, and each DataInMsg call replaces what the
        ' last line left.
        Dim oMsg As New Message
        oMsg.DataInMsg("LE,PTT;0.67;27515;0.71;0.67;1500;15:49:28;1896;.690;.680;-.01;-1.471;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;1.11;0.25;")
        Assert.Equal("LE", oMsg.MsgType)
        ' The body splits into 29 fields because the line ends with ";", which leaves an empty
        ' field at index 28.
        Assert.Equal(29, oMsg.GetFieldCount)
        Assert.Equal("PTT", oMsg.GetValue(Message.SET_LE.SymbolStatus))
        ' SymbolStatus and SET_SYMBOL both read field 0.
        Assert.Equal("PTT", oMsg.GetValue(Message.SET_LE.SET_SYMBOL))
        Assert.Equal("0.67", oMsg.GetValue(Message.SET_LE.CLOSE_PRICE))
        Assert.Equal("15:49:28", oMsg.GetValue(Message.SET_LE.SET_LAST_UPD))
        Assert.Equal(".680", oMsg.GetValue(Message.SET_LE.SET_LAST_PREV))
        Assert.Equal("-.01", oMsg.GetValue(Message.SET_LE.Change))
        Assert.Equal("-1.471", oMsg.GetValue(Message.SET_LE.SET_PER_CHG))
        Assert.Equal("109576", oMsg.GetValue(Message.SET_LE.SET_TRNOVR))
        ' Counting back from 29: index 24 is "100", 26 is "1.11" and 27 is "0.25". The empty field
        ' 23 before "100" keeps its place in the count.
        Assert.Equal("100", oMsg.GetValue(oMsg.GetFieldCount - 5))
        Assert.Equal("1.11", oMsg.GetValue(oMsg.GetFieldCount - 3))
        Assert.Equal("0.25", oMsg.GetValue(oMsg.GetFieldCount - 2))
        ' Index 29 is one past the last field and reads as "", not as an error.
        Assert.Equal("", oMsg.GetValue(oMsg.GetFieldCount))

        ' The ",EOF" trailer is not a field.
        oMsg.DataInMsg("LE,PTT;999.00;946;331.00;331.00;946;9:55:38;31313;331.000;333.000;-2;-.6006;8.922;2618;1.07;88561;-.7076;3006191;;0;0;0;0,EOF")
        ' With the trailer gone the body has 23 fields, so field 22 reads "0" rather than "0,EOF".
        Assert.Equal(23, oMsg.GetFieldCount)
        Assert.Equal("0", oMsg.GetValue(22))
    End Sub

    <Fact>
    Public Sub NH_SplitOnHashOnly()
        Dim oMsg As New Message
        ' Only the first comma separates the type, so the commas and semicolons in the title stay
        ' inside field 1. The trailing CR LF does not reach the last field.
        oMsg.DataInMsg("NH,PTT#Plans, deals; more#19/11/09 11:37#2177799#0200#5000;4300;0;0;0#TRANS#T#F#16#0#Y" & vbCrLf)
        Assert.Equal("NH", oMsg.MsgType)
        Assert.Equal(12, oMsg.GetFieldCount)
        Assert.Equal("PTT", oMsg.GetValue(Message.NEWS_NH.SECURITY_SYMBOL))
        Assert.Equal("Plans, deals; more", oMsg.GetValue(Message.NEWS_NH.STORY_TITLE))
        Assert.Equal("19/11/09 11:37", oMsg.GetValue(Message.NEWS_NH.DATETIME))
        Assert.Equal("2177799", oMsg.GetValue(Message.NEWS_NH.REFERENCE_CATEGORY))
        ' Field 5 keeps its semicolons because NH splits on "#" alone.
        Assert.Equal("5000;4300;0;0;0", oMsg.GetValue(Message.NEWS_NH.News_Type))
        Assert.Equal("T", oMsg.GetValue(Message.NEWS_NH.STORY_LANG))
        Assert.Equal("Y", oMsg.GetValue(11))
    End Sub

    <Fact>
    Public Sub IndexTypes_FieldsByName()
        Dim oMsg As New Message
        ' By index, IU_SET_VALUE is 3, TotalVol 4, IU_SET_VOLUME 5 and MinIndex 18. The four empty
        ' fields 13 to 16 still count.
        oMsg.DataInMsg("IU,1400.5;2.5;0.18;1200;3000000;4500000;10;5;7;100;200;300;10:00:00;;;;;1410.2;1390.1")
        Assert.Equal("1200", oMsg.GetValue(Message.SET_IU.IU_SET_VALUE))
        Assert.Equal("4500000", oMsg.GetValue(Message.SET_IU.IU_SET_VOLUME))
        Assert.Equal("3000000", oMsg.GetValue(Message.SET_IU.TotalVol))
        Assert.Equal("1390.1", oMsg.GetValue(Message.SET_IU.MinIndex))

        ' IS_SMBID is field 1, SET_INDX_IVAL 2, IS_PREV 4, AccVol 6 and Low 19.
        oMsg.DataInMsg("IS,A;95;900.1;-1.2;-0.13;50;600;700;1;2;3;4;5;6;10:00:00;;;;905;899")
        Assert.Equal("95", oMsg.GetValue(Message.SET_IS.IS_SMBID))
        Assert.Equal("900.1", oMsg.GetValue(Message.SET_IS.SET_INDX_IVAL))
        Assert.Equal("-0.13", oMsg.GetValue(Message.SET_IS.IS_PREV))
        Assert.Equal("600", oMsg.GetValue(Message.SET_IS.AccVol))
        Assert.Equal("899", oMsg.GetValue(Message.SET_IS.Low))

        ' MAIAccVal is field 5 and MAIHigh is field 16, after the time at 12 and three empty
        ' fields.
        oMsg.DataInMsg("MIU,400.2;1;0.25;30;40;50;1;2;3;4;5;6;10:00:00;;;;401;399")
        Assert.Equal("50", oMsg.GetValue(Message.SET_MIU.MAIAccVal))
        Assert.Equal("401", oMsg.GetValue(Message.SET_MIU.MAIHigh))

        oMsg.DataInMsg("SI,S;;10:00:00;2024-01-05;2;101.5;202.5")
        ' The double 6.0 converts to the SET_SI value 6, the last of the seven fields ("S" at 0
        ' through "202.5" at 6). SET_IV.DATE reads index 3 of the same line.
        Assert.Equal("202.5", oMsg.GetValue(CType(6.0, Message.SET_SI)))
        Assert.Equal("2024-01-05", oMsg.GetValue(Message.SET_IV.DATE))

        ' IVV splits on ";" only, so the "#" and ":" groups stay together as field 0. TIME and
        ' SET_SIV.All read that field, and DATE reads index 2.
        oMsg.DataInMsg("IVV,1#102#1#5#3:2#103#2#6#4;2009-12-15;10.55.00")
        Assert.Equal("1#102#1#5#3:2#103#2#6#4", oMsg.GetValue(Message.SET_IVV.TIME))
        Assert.Equal("10.55.00", oMsg.GetValue(Message.SET_IVV.DATE))
        Assert.Equal("1#102#1#5#3:2#103#2#6#4", oMsg.GetValue(Message.SET_SIV.All))
    End Sub

    <Fact>
    Public Sub EmptyAndShortLines_ResetTheLastMessage()
        Dim oMsg As New Message
        oMsg.DataInMsg("LE,PTT;0.67")
        ' An empty line clears the type and fields of the previous LE line.
        oMsg.DataInMsg("")
        Assert.Equal("", oMsg.MsgType)
        Assert.Equal(0, oMsg.GetFieldCount)
        Assert.Equal("", oMsg.GetValue(Message.SET_LE.SYMBOL))

        ' With no comma, the whole line is the type and there is no body.
        oMsg.DataInMsg("LE")
        Assert.Equal("LE", oMsg.MsgType)
        Assert.Equal(0, oMsg.GetFieldCount)

        oMsg.DataInMsg("LE,PTT")
        Assert.Equal(1, oMsg.GetFieldCount)
        Assert.Equal("", oMsg.GetValue(Message.SET_LE.LAST))
        ' GetFieldCount - 3 is -2 here, and a negative index also reads as "".
        Assert.Equal("", oMsg.GetValue(oMsg.GetFieldCount - 3))
    End Sub
End Class
