Namespace BroadcastMsg
    ''' <summary>
    ''' Parses one broadcast line "TYPE,BODY[,EOF]". The body fields are split by "#" for NH and by ";" for
    ''' every other type. One instance is reused: each DataInMsg call replaces the previous message.
    ''' </summary>
    Public Class Message
        Private _MsgType As String = ""
        Private _Fields As String() = New String() {}

        ''' <summary>Price message "LE". Several names are used for the same field.</summary>
        Public Enum SET_LE
            SYMBOL = 0
            SECURITY_SYMBOL = 0
            SET_SYMBOL = 0
            SymbolStatus = 0
            LAST = 1
            CLOSE_PRICE = 1
            SET_LAST = 1
            SET_LAST_UPD = 6
            SET_LAST_PREV = 9
            Change = 10
            SET_CHG = 10
            PerChange = 11
            SET_PER_CHG = 11
            SET_TRNOVR = 15
        End Enum

        ''' <summary>News message "NH" (fields split by "#").</summary>
        Public Enum NEWS_NH
            SYMBOL = 0
            SECURITY_SYMBOL = 0
            STORY_TITLE = 1
            NEWS_DETAIL = 1
            SHOW_DATE = 2
            DATETIME = 2
            STORY_ID = 3
            REFERENCE_CATEGORY = 3
            News_Type = 5
            CATEGORY_ID = 5
            STORY_LANG = 7
            SOURCE = 7
        End Enum

        ''' <summary>SET index update "IU": 17 fields, or 19 with MaxIndex and MinIndex.</summary>
        Public Enum SET_IU
            NewIndexValue = 0
            IU_SET_INDEX = 0
            ChangeIndex = 1
            IU_SET_CHANGE = 1
            ChangePercent = 2
            IU_SET_PRCHANGE = 2
            TurnoverDeals = 3
            IU_SET_VALUE = 3
            TotalVol = 4
            IU_SET_DEAL = 4
            TotalValue = 5
            IU_SET_VOLUME = 5
            UpCount = 6
            NoChgCount = 7
            DownCount = 8
            UpVol = 9
            UchcVol = 10
            DownVol = 11
            MaxIndex = 17
            MinIndex = 18
        End Enum

        ''' <summary>Index statistics "IS": 18 fields, or 20 with High and Low.</summary>
        Public Enum SET_IS
            type = 0
            SET_SECU_TYP = 0
            field = 1
            SET_GROUP_SYM = 1
            IS_SMBID = 1
            Index = 2
            SET_INDX_IVAL = 2
            IS_VALUE = 2
            Change = 3
            SET_INDX_IFLC = 3
            IS_PRICE = 3
            PrcntChange = 4
            IS_PREV = 4
            Transactions = 5
            AccVol = 6
            IS_VOLUME = 6
            AccValue = 7
            Up = 8
            NoChange = 9
            Down = 10
            VolUp = 11
            VolNoChange = 12
            VolDown = 13
            High = 18
            Low = 19
        End Enum

        ''' <summary>mai index update "MIU": 16 fields, or 18 with MAIHigh and MAILow.</summary>
        Public Enum SET_MIU
            MAIIndex = 0
            MAIChg = 1
            MAIPChg = 2
            MAIDeals = 3
            MAIAccVol = 4
            MAIAccVal = 5
            MAIUp = 6
            MAINoChg = 7
            MAIDown = 8
            MAIVolUp = 9
            MAIVolNoChg = 10
            MAIVolDown = 11
            MAIHigh = 16
            MAILow = 17
        End Enum

        ''' <summary>Sector index "SI": field n is the sector whose index number is n (5 and up).</summary>
        Public Enum SET_SI
            [DATE] = 3
        End Enum

        ''' <summary>Sector volume "SIV": field 0 is the ":"-separated list of id#volume#value.</summary>
        Public Enum SET_SIV
            All = 0
        End Enum

        ''' <summary>SET industry index "IV": field 5 + k is record k of the industry reply.</summary>
        Public Enum SET_IV
            [DATE] = 3
        End Enum

        ''' <summary>SET industry volume "IVV": field 0 is the ":"-separated list, field 2 the time shown.</summary>
        Public Enum SET_IVV
            TIME = 0
            [DATE] = 2
        End Enum

        Public Sub New()
        End Sub

        Public ReadOnly Property MsgType() As String
            Get
                Return Me._MsgType
            End Get
        End Property

        Public Sub DataInMsg(ByVal text As String)
            Dim strBody As String = ""
            Dim intComma As Integer

            text = (text & "").Replace(vbCr, "").Replace(vbLf, "")
            intComma = InStr(text, ",")
            If intComma > 0 Then
                Me._MsgType = Left(text, intComma - 1)
                strBody = Mid(text, intComma + 1)
            Else
                Me._MsgType = text
            End If
            If strBody.EndsWith(",EOF") Then strBody = Left(strBody, Len(strBody) - 4)

            If strBody = "" Then
                Me._Fields = New String() {}
            ElseIf Me._MsgType = "NH" Then
                Me._Fields = Split(strBody, "#")
            Else
                Me._Fields = Split(strBody, ";")
            End If
        End Sub

        Public Function GetValue(ByVal index As Integer) As String
            If index < 0 OrElse index >= Me._Fields.Length Then Return ""
            Return Me._Fields(index)
        End Function

        Public Function GetFieldCount() As Integer
            Return Me._Fields.Length
        End Function
    End Class
End Namespace
