''' <summary>
''' Reads and writes MResult readings, UserProfile and UserSystemSet rows, MeterInfo entries and
''' LanguageItem labels. Most methods build SQL text, open their own DBAccess_OleDB on DataDb and
''' run one command. After an exception they show its message and return Nothing, 0, False or an
''' empty string. Reading queries use the UserID field set at construction. Some statistics pass
''' each value through a chFormValue routine and then aggregate in code, while others aggregate
''' stored values in SQL. Filters share rules: inclusive day bounds built by GT, whole-hour time
''' bounds, slot 0 for every slot, and zero thresholds for no bound.
''' </summary>
Public Class GetData
    ''' <summary>
    ''' Never changed after construction, so one GetData instance serves one user's readings for its
    ''' whole life, and showing another user's readings needs a new instance. SqlText quote-doubles
    ''' it each time it is placed into a query.
    ''' </summary>
    Dim UserID As String
    ''' <summary>
    ''' Every blood glucose query adds this condition, so only rows whose MR_BGType is '00', '10' or
    ''' '20' reach lists, charts and statistics. A row written with any other code is stored but
    ''' never shown by these queries.
    ''' </summary>
    Dim sShowBGType As String = "( MR_BGType = '00' or  MR_BGType = '10' or MR_BGType = '20')"

    ''' <summary>
    ''' Relative path handed to every DBAccess_OleDB instance. Each method opens its own instance
    ''' rather than sharing one.
    ''' </summary>
    Private DataDb As String = "TeldalorData\Result.teldalor"

    ''' <summary>
    ''' UserID scopes every MResult query that filters on MR_UserID.
    ''' </summary>
    Public Sub New(ByVal DataUser As String)
        ' DataUser is stored as given, with no trim or case change, so it must match MR_UserID
        ' exactly for the reading queries to return rows.
        UserID = DataUser
    End Sub

    ''' <summary>
    ''' With this constructor UserID stays Nothing, and SqlText plus &amp; turn it into '', so
    ''' per-user reading queries match only rows with an empty MR_UserID.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Deletes every profile with that name and no MResult rows. The result is 1 whenever no
    ''' exception is raised, even if no row matched.
    ''' </summary>
    Public Function DeleteUsers(ByVal UserName As String) As Int32

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' The NOT EXISTS subquery is correlated on UP_UserID, so a profile that owns even one
            ' MResult row, of any MR_Type, survives. When several profiles share UserName, only
            ' those without readings are removed. Readings are never deleted here. The name must
            ' match exactly, with no trimming, unlike the name checks further down.
            Dim sDel As String = "Delete from UserProfile where UP_Name = '" & SqlText(UserName) & "'" & _
                                 " and not exists (select * from MResult where MR_UserID = UP_UserID)"

            ' ExecuteCmd's return value is discarded, so the number of rows removed never reaches
            ' the caller.
            dbAcc.ExecuteCmd(sDel)

            Return 1

        Catch ex As Exception

            ' Any failure, including one while opening DataDb, is shown in a message box and
            ' turned into 0, so no exception leaves this method.
            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' The join to LanguageItem drops readings whose slot has no 'slot' label in Lang. MR_Value1 is
    ''' returned as text through cstr. A slot of 0 means no slot filter, and ifAll skips the date
    ''' range.
    ''' </summary>
    Public Function getBGDataString(ByVal strDate As Date, ByVal endDate As Date, ByVal slot As Short, ByVal Lang As String, ByVal ifAll As Boolean) As DataTable

        ' GetDataTable's result replaces this empty table. Only the Catch path returns Nothing, so
        ' a caller must test for Nothing before reading Rows.
        Dim BGTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String


            ' The two-table FROM with MR_Slot = LI_Cde in the WHERE acts as an inner join. Each
            ' reading is listed once per LanguageItem row that has its slot code, type 'slot' and
            ' language Lang. If one code had two such labels, every reading in that slot would
            ' appear twice. LI_Context carries the slot label into the result.
            sSelect = "select MR_AutoID,MR_Date,MR_Time,MR_Slot" & _
                             ",cstr(MR_Value1) as MR_Value1 " & _
                             ",LI_Context,MR_Note,MR_MProjCode " & _
                             "   from MResult,LanguageItem " & _
                             " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                  "  and MR_Type = 1 and " & sShowBGType & _
                                  " and  LI_Type = 'slot' " & _
                                  "  and LI_Language = '" & SqlText(Lang) & "' " & _
                                  "  and MR_Slot =  LI_Cde  "

            ' Both bounds come from .Date, so the times held in strDate and endDate are ignored.
            ' The range is never swapped, so an endDate earlier than strDate matches no row. With
            ' ifAll True, neither date is read.
            If Not ifAll Then

                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & " #"


            End If

            ' The Short is appended as plain digits, so slot 3 adds ' and MR_Slot =3'. This
            ' condition sits on top of the join, so asking for a slot with no label in Lang still
            ' returns an empty table.
            If slot <> 0 Then

                sSelect = sSelect & " and MR_Slot =" & slot.ToString()

            End If

            ' Newest reading first: rows are ordered by MR_Date descending and, within one day, by
            ' MR_Time descending.
            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"

            BGTable = dbAcc.GetDataTable(sSelect)

            Return BGTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

#Region "BPProfile"
    ''' <summary>
    ''' Values 1 and 2 come back as Single through CSng. MR_Value3 is returned as stored. ifAllDate
    ''' and ifAllTime each drop their own filter.
    ''' </summary>
    Public Function getBPData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable

        Dim BPData As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' There is no LanguageItem join here, so no label lookup can drop a row. Every MR_Type
            ' 2 reading of the user that passes the filters below is returned. MR_UserID is part
            ' of the result, and MR_Slot is not selected.
            Dim sSelect As String = "select MR_AutoID,MR_UserID,MR_Date,MR_Time" & _
                             ",CSng(MR_Value1) as MR_Value1" & ",CSng(MR_Value2) as MR_Value2" & _
                             ",MR_Value3" & _
                             ",MR_Note,MR_MProjCode " & _
                             "   from MResult " & _
                             " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                  "  and MR_Type = 2 "


            ' With ifAllDate True, strDate and endDate are never read, so any Date can be passed
            ' for them.
            If Not ifAllDate Then

                ' Both bounds are inclusive and come from the date part only, so a range from one
                ' day to the same day returns that day's readings.
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & "# "


            End If

            ' With ifAllTime True, strTime and endTime are never read. Otherwise the hours come
            ' from their Hour property and are inlined as digits from 0 through 23.
            If Not ifAllTime Then

                ' Only the hour is compared, and both ends are inclusive: strTime 08:30 and
                ' endTime 17:15 keep readings from 08:00 through 17:59. The range does not wrap
                ' past midnight, so a start hour later than the end hour selects no rows.
                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                    "  and hour(MR_Time) <= " & endTime.Hour & " "


            End If

            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"

            BPData = dbAcc.GetDataTable(sSelect)

            Return BPData

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
#End Region

#Region "ThermoProfile"

    ''' <summary>
    ''' Thermometer readings are MR_Type 60 or 61. Both types are always mixed together in these
    ''' queries.
    ''' </summary>
    Public Function getThermoData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable
        Dim ThermoData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' MR_Type is not selected, so nothing in the result tells a type 60 reading from a
            ' type 61 one. MR_Value1 is the only measured column, read as Single by CSng.
            Dim sSelect As String = "select MR_AutoID,MR_UserID,MR_Date,MR_Time,CSng(MR_Value1) as MR_Value1,MR_Note" & _
                                      "   from MResult " & _
                                       " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                            "  and (MR_Type = 60 or MR_Type=61) "
            ' The date and hour filters follow the same inclusive rules as getBPData and apply to
            ' both thermometer types at once.
            If Not ifAllDate Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                    "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If
            If Not ifAllTime Then
                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                 "  and hour(MR_Time) <= " & endTime.Hour & " "
            End If
            ' Newest first, as in the other list queries.
            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"
            ThermoData = dbAcc.GetDataTable(sSelect)
            Return ThermoData
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' This Function returns the report rows. The Friend Sub overload of the same name returns only
    ''' the summary figures as strings.
    ''' </summary>
    Public Function getThermoReportData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable
        Dim ThermoData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' Compared with getThermoData, MR_AutoID and MR_UserID are not selected, so a report
            ' row cannot be traced back to its MResult row for editing or deletion. MR_Value1 is
            ' the stored value as Single, and chFormValue_Thermo is not applied in this Function.
            Dim sSelect As String = "select MR_Date,MR_Time,CSng(MR_Value1) as MR_Value1,MR_Note" & _
                                      "   from MResult " & _
                                       " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                            "  and (MR_Type = 60 or MR_Type=61) "
            If Not ifAllDate Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                    "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If
            If Not ifAllTime Then
                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                 "  and hour(MR_Time) <= " & endTime.Hour & " "
            End If
            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"
            ThermoData = dbAcc.GetDataTable(sSelect)
            Return ThermoData
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Thresholds are tested after chFormValue_Thermo, so T1 and T2 are in converted units, while
    ''' getThermoReportSTData compares them with stored values.
    ''' </summary>
    Friend Sub getThermoReportData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean, ByVal T1 As Single, ByVal T2 As Single, ByRef sCount As String, ByRef AVG As String, ByRef Max As String, ByRef Min As String, ByRef Stdev As String)
        Dim ThermoData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' This is the same query as the report Function. Of the selected columns, the loop
            ' below reads only MR_Value1, so date, time and note do not affect any output.
            Dim sSelect As String = "select MR_Date,MR_Time,CSng(MR_Value1) as MR_Value1,MR_Note" & _
                                      "   from MResult " & _
                                       " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                            "  and (MR_Type = 60 or MR_Type=61) "
            If Not ifAllDate Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                    "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If
            If Not ifAllTime Then
                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                 "  and hour(MR_Time) <= " & endTime.Hour & " "
            End If
            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"
            ThermoData = dbAcc.GetDataTable(sSelect)

            ' DataTable.Compute aggregates a named column of the table it is called on. So the
            ' values that pass the thresholds are copied into this one-column Single table, and
            ' ThermoData itself is left untouched.
            Dim ModifyThermoData As New DataTable
            ModifyThermoData.Columns.Add("MR_Value", GetType(Single))
            Dim ThermoValue As Single = 0
            For i As Integer = 0 To ThermoData.Rows.Count - 1
                ' NewRow makes a detached row with the table's schema. The row joins
                ' ModifyThermoData only when Rows.Add runs, so a value rejected by the thresholds
                ' simply leaves its row unused.
                Dim dr As DataRow = ModifyThermoData.NewRow
                ' The raw column value goes to chFormValue_Thermo as an Object. From here on, the
                ' thresholds and every statistic use its result, not the stored MR_Value1.
                ThermoValue = chFormValue_Thermo(ThermoData.Rows(i)("MR_Value1"))
                Dim MRValue As New Decimal(ThermoValue)
                ' MRStatic is used only for the comparisons. ThermoValue, the unrounded Single, is
                ' what gets written into a kept row, so the statistics work on the Single values.
                Dim MRStatic As Double = MRValue
                ' Zero in T1 or T2 means "not set". T1 alone keeps values strictly above T1, T2
                ' alone keeps values strictly below T2, and both together keep T2 <= value <= T1,
                ' so T1 is the upper bound. Example: T1 = 38.0 and T2 = 36.0 keep 36.0 through
                ' 38.0. With both zero, every row is kept. A bound of exactly 0 cannot be
                ' expressed.
                If T1 <> 0 AndAlso T2 = 0 Then
                    ' A Single such as 37.2 is really 37.2000008. New Decimal(Single) rounds to
                    ' seven significant digits and gives exactly 37.2, which widens to Double
                    ' 37.2. Without that round trip, a reading equal to an inclusive bound would
                    ' compare as larger than the Decimal of T1 and fail the <= test.
                    If (MRStatic > New Decimal(T1)) Then
                        dr("MR_Value") = ThermoValue
                        ModifyThermoData.Rows.Add(dr)
                    End If
                ElseIf T1 = 0 AndAlso T2 <> 0 Then
                    If (MRStatic < New Decimal(T2)) Then
                        dr("MR_Value") = ThermoValue
                        ModifyThermoData.Rows.Add(dr)
                    End If
                ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                    If (MRStatic <= New Decimal(T1)) AndAlso (MRStatic >= New Decimal(T2)) Then
                        dr("MR_Value") = ThermoValue
                        ModifyThermoData.Rows.Add(dr)
                    End If
                Else
                    dr("MR_Value") = ThermoValue
                    ModifyThermoData.Rows.Add(dr)
                End If

            Next

            ' The count is taken from the filtered table, so it reports readings that passed T1
            ' and T2, not every row the query returned.
            sCount = ModifyThermoData.Rows.Count.ToString()
            ' Compute returns DBNull when no row qualifies, and {0:N2} formats DBNull as an empty
            ' string, which the check below turns into 0.00. N2 follows the current culture and
            ' adds group separators: 1234.5 becomes 1,234.50 under en-US.
            AVG = String.Format("{0:N2}", ModifyThermoData.Compute("AVG(MR_Value)", String.Empty))
            If AVG = String.Empty Then
                AVG = "0.00"
            End If
            Max = String.Format("{0:N2}", ModifyThermoData.Compute("Max(MR_Value)", String.Empty))
            If Max = String.Empty Then
                Max = "0.00"
            End If
            Min = String.Format("{0:N2}", ModifyThermoData.Compute("Min(MR_Value)", String.Empty))
            If Min = String.Empty Then
                Min = "0.00"
            End If
            ' DataTable.Compute's Stdev is the sample standard deviation and gives DBNull for
            ' fewer than two rows. So a single qualifying reading ends as 0.00, the same text as
            ' no readings at all.
            Stdev = String.Format("{0:N2}", ModifyThermoData.Compute("Stdev(MR_Value)", String.Empty))
            If Stdev = String.Empty Then
                Stdev = "0.00"
            End If

        Catch ex As Exception
            ' Every ByRef output is reset to an empty string so the caller never keeps figures
            ' from an earlier call. The chained assignments copy that empty string down the list.
            Stdev = ""
            Min = Stdev
            Max = Min
            AVG = Max
            sCount = AVG
            ' The outputs are cleared before the message box appears, so they are already empty
            ' while it is shown.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Statistics are computed by Jet on stored MR_Value1, with no chFormValue_Thermo conversion,
    ''' and are returned as one row with VCOU, VAVG, VMAX, VMIN and VSD.
    ''' </summary>
    Public Function getThermoReportSTData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean, ByVal T1 As Single, ByVal T2 As Single) As DataTable
        Dim ThermoSTData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            ' Jet's Avg, Max and Min return Null when no row matches, and StDev returns Null for
            ' fewer than two rows. IIF(IsNull(...)) replaces each Null with 0, so a single reading
            ' gives VSD 0, and no readings give VCOU 0 with zeros elsewhere.
            sSelect = "select count(*) as VCOU, " & _
                               "IIF(IsNull(Avg(MR_Value1)),0,Avg(MR_Value1)) as VAVG, " & _
                               "IIF(IsNull(Max(MR_Value1)),0,Max(MR_Value1)) as VMAX, " & _
                               "IIF(IsNull(Min(MR_Value1)),0,Min(MR_Value1)) as VMIN, " & _
                               "IIF(IsNull(StDev(MR_Value1)),0,StDev(MR_Value1)) as VSD " & _
                               "   from MResult " & _
                                " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                     "  and (MR_Type = 60 or MR_Type=61) "
            ' The date and hour filters match the report Sub, so both start from the same readings
            ' before any threshold is applied.
            If Not ifAllDate Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                    "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If
            If Not ifAllTime Then
                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                 "  and hour(MR_Time) <= " & endTime.Hour & " "
            End If

            ' The same zero-means-unset rule as the report Subs, but applied in SQL to the stored
            ' MR_Value1 before any conversion. Example: T1 = 38 and T2 = 36 add "MR_Value1 <= 38
            ' and MR_Value1 >= 36".
            If T1 <> 0 AndAlso T2 = 0 Then
                ' InvariantCulture writes the decimal separator as a dot. A bound such as 37.5
                ' therefore stays one SQL number, even when the current culture would write 37,5
                ' and split the literal at the comma.
                sSelect = sSelect & " and MR_Value1 > " & T1.ToString(Globalization.CultureInfo.InvariantCulture)
            ElseIf T1 = 0 AndAlso T2 <> 0 Then
                sSelect = sSelect & " and MR_Value1 < " & T2.ToString(Globalization.CultureInfo.InvariantCulture)
            ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                sSelect = sSelect & " and MR_Value1 <= " & T1.ToString(Globalization.CultureInfo.InvariantCulture) & " and MR_Value1 >= " & T2.ToString(Globalization.CultureInfo.InvariantCulture)
            End If

            ' An aggregate query with no GROUP BY returns exactly one row even when no reading
            ' matches. So on success the table holds a single row with all five columns.
            ThermoSTData = dbAcc.GetDataTable(sSelect)

            Return ThermoSTData

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function
#End Region

    ''' <summary>
    ''' Deletes by MR_AutoID whatever the row's MR_Type, so it removes pressure and temperature
    ''' readings too.
    ''' </summary>
    Public Function delBGData(ByVal delID As Integer) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' delID is an Integer and is inlined as digits. An id with no row deletes nothing and
            ' raises no error.
            Dim sDel As String = "delete from MResult where MR_AutoID = " & delID


            ' Whatever ExecuteCmd returns is converted with Convert.ToInt32, and the Catch path
            ' also gives 0.
            Return Convert.ToInt32(dbAcc.ExecuteCmd(sDel))

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function


    ''' <summary>
    ''' Inserts one MR_Type 1 reading and returns ExecuteCmd's result, or 0 after a failure.
    ''' MR_BGType, MR_Value2, MR_Value3 and MR_MProjCode are not written, so they get whatever the
    ''' table supplies. If MR_BGType ends up Null, the row fails the sShowBGType test and no BG
    ''' list, chart or statistic shows it.
    ''' </summary>
    Public Function AddGBData(ByVal MR_UserID As String, ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' MR_Type is fixed at 1 and MR_UserID is inlined from the argument, so Para carries
            ' only date, time, slot, value and note, in that positional order. MR_UploadDate is
            ' DateTime.Now converted to text in the current culture when the call runs.
            Dim sInset As String = "Insert into MResult " & _
                    "        (MR_UserID,MR_Date,MR_Time,MR_Slot,MR_Type,MR_Value1,MR_Note,MR_UploadDate)" & _
                    " values ('" & SqlText(MR_UserID) & "',@MR_Date,@MR_Time,@MR_Slot,1,@MR_Value1,@MR_Note,'" & DateTime.Now & "') "

            ' Para is bound in collection order against the five placeholders, so an entry placed
            ' before the date would move every value one column along.
            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

#Region "BPProfile"
    ''' <summary>
    ''' Inserts one reading with three values and returns ExecuteCmd's result, or 0 after a failure.
    ''' MR_Slot, MR_BGType and MR_MProjCode are left to the table. A row written here with MR_Type 1
    ''' appears in the BG lists only if the table supplies an MR_BGType that sShowBGType accepts.
    ''' </summary>
    Public Function AddBPData(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' MR_Type comes from Para here, so this insert can store any type. Parameters bind by
            ' position in the order listed.
            Dim sInset As String = "Insert into MResult " & _
                    "        (MR_UserID,MR_Date,MR_Time,MR_Type,MR_Value1,MR_Value2,MR_Value3,MR_Note,MR_UploadDate)" & _
                    " values (@MR_UserID,@MR_Date,@MR_Time,@MR_Type,@MR_Value1,@MR_Value2,@MR_Value3,@MR_Note,'" & DateTime.Now & "') "

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' Updates one MResult row chosen by MR_AutoID and returns ExecuteCmd's result, or 0 after a
    ''' failure. No MR_Type test is made. Every reading query filters on MR_UserID, so a new value
    ''' there moves the reading into another user's lists.
    ''' </summary>
    Public Function EditBPData(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' Only the owner, date, time and note change. The measured values and MR_Type stay as
            ' stored. Para must supply the four Set values first and MR_AutoID last.
            Dim sInset As String = "Update MResult " & _
                   "   Set MR_UserID = @MR_UserID, " & _
                        "       MR_Date   = @MR_Date, " & _
                        "       MR_Time   = @MR_Time, " & _
                        "       MR_Note   = @MR_Note " & _
                   "   Where MR_AutoID = @MR_AutoID"

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Updates one row chosen by autoid without checking its MR_Type, and returns ExecuteCmd's
    ''' result, or 0 after a failure. A new MR_Slot moves the reading into another slot group in
    ''' every list, chart and statistic that filters or joins on MR_Slot.
    ''' </summary>
    Public Function EditGBData(ByVal autoid As Integer, ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer


        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' autoid is inlined, so Para holds date, time, slot and note in that order. MR_Value1
            ' cannot be changed through this call.
            Dim sInset As String = "Update MResult " & _
                    "   Set MR_Date = @MR_Date, MR_Time = @MR_Time," & _
                   "      MR_Slot = @MR_Slot, MR_Note = @MR_Note " & _
                   " Where MR_AutoID = " & autoid

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' Updates one row chosen by autoid without checking its MR_Type, and returns ExecuteCmd's
    ''' result, or 0 after a failure. MR_Slot is not touched here.
    ''' </summary>
    Public Function EditThermoData(ByVal autoid As Integer, ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer


        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' autoid is inlined, so Para holds date, time and note in that order. The measured
            ' temperature is never changed.
            Dim sInset As String = "Update MResult " & _
                    "   Set MR_Date = @MR_Date, MR_Time = @MR_Time," & _
                   "     MR_Note = @MR_Note " & _
                   " Where MR_AutoID = " & autoid

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' Returns LI_Cde and LI_Context of the 'slot' labels in lang, ascending by code. The BG list,
    ''' report and chart queries join MR_Slot with these codes. In those queries a slot argument of
    ''' 0 means no slot filter, while CBType decides whether code 0 is listed here.
    ''' </summary>
    Public Function getSlotItem(ByVal lang As String, ByVal CBType As Integer) As DataTable

        Dim SlotItem As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select LI_Cde, LI_Context from LanguageItem " & _
                          " where LI_Type =  'slot' " & _
                              " and LI_Language = '" & SqlText(lang) & "'"
            ' CBType 2 leaves out the entry with code 0; any other CBType keeps it.
            If CBType = 2 Then
                sSelect = sSelect & " and LI_Cde <> 0"
            End If
            sSelect = sSelect & " order by LI_Cde"
            SlotItem = dbAcc.GetDataTable(sSelect)


            Return SlotItem

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Same shape as getSlotItem, but for LI_Type 'TimeRange'. CBType 2 drops code 0, any other
    ''' CBType keeps it, and rows come back ascending by LI_Cde.
    ''' </summary>
    Public Function getTimeRangeItem(ByVal lang As String, ByVal CBType As Integer) As DataTable

        Dim TimeRangeItem As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select LI_Cde, LI_Context from LanguageItem " & _
                          " where LI_Type =  'TimeRange' " & _
                              " and LI_Language = '" & SqlText(lang) & "'"
            If CBType = 2 Then
                sSelect = sSelect & " and LI_Cde <> 0"
            End If
            sSelect = sSelect & " order by LI_Cde"
            TimeRangeItem = dbAcc.GetDataTable(sSelect)

            Return TimeRangeItem

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    'getLanguageItem
    Public Function getLanguageItem(ByVal LIType As String, ByVal Lang As String) As DataTable

        Dim Tbl As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            ' LIType and Lang are quote-doubled for the query. The order test below compares the
            ' raw strings, so the sort direction depends on the exact text passed in.
            sSelect = "select LI_Cde, LI_Context from LanguageItem " & _
                      " where LI_Type = '" & SqlText(LIType) & "' " & _
                          "  And LI_Language = '" & SqlText(Lang) & "' "

            ' Hungarian BGUnit labels and all height, weight and thermometer unit labels come back
            ' in descending code order, and every other type comes back ascending. A caller that
            ' picks a row by position depends on this order.
            If LIType = "BGUnit" AndAlso Lang = "hu" Then
                sSelect = sSelect & " order by LI_Cde desc"
            ElseIf LIType = "HeightUnit" OrElse LIType = "WeightUnit" OrElse LIType = "ThermoUnit" Then
                sSelect = sSelect & " order by LI_Cde desc"
            Else
                sSelect = sSelect & " order by LI_Cde "
            End If

            Tbl = dbAcc.GetDataTable(sSelect)

            Return Tbl

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Returns the same rows as getLanguageItem, but always ascending by LI_Cde, whatever LIType
    ''' and Lang are. The unit lists therefore come back in the opposite order from getLanguageItem.
    ''' </summary>
    Public Function getLanguageItem2(ByVal LIType As String, ByVal Lang As String) As DataTable

        Dim Tbl As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            sSelect = "select LI_Cde, LI_Context from LanguageItem " & _
                      " where LI_Type = '" & SqlText(LIType) & "' " & _
                          "  And LI_Language = '" & SqlText(Lang) & "'"

            sSelect = sSelect & " order by LI_Cde"

            Tbl = dbAcc.GetDataTable(sSelect)

            Return Tbl

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Lists the LanguageName rows whose Visible equals the text '1', ordered by OrderNo, with the
    ''' display name and LI_Cde. Visible is compared as text, so a row holding any other value, or
    ''' Null, is hidden.
    ''' </summary>
    Public Function getLanguageInfo() As DataTable

        Dim Tbl As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            sSelect = "Select LanguageName,LI_Cde from LanguageName where Visible='1' order by OrderNo"


            Tbl = dbAcc.GetDataTable(sSelect)

            Return Tbl

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns columns named LanguageName and LI_Cde, the same as the parameterless overload, so a
    ''' caller can treat the two tables alike. Only the source of the displayed name differs.
    ''' </summary>
    Public Function getLanguageInfo(ByVal LIType As String, ByVal Lang As String) As DataTable

        Dim Tbl As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String
            ' Same visible languages as the parameterless overload, but each name is the LIType
            ' label in Lang. A language without such a label is left out.
            sSelect = "Select LanguageItem.Li_context as LanguageName, LanguageName.li_cde as LI_Cde from LanguageName" & _
            " ,LanguageItem " & _
            " where LanguageName.Li_cde=LanguageItem.Li_cde " & _
            " and LanguageItem.Li_Type='" & SqlText(LIType) & "' and  LanguageItem.Li_language= '" & SqlText(Lang) & "' " & _
            " and LanguageName.visible='1' order by OrderNo"

            Tbl = dbAcc.GetDataTable(sSelect)

            Return Tbl

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Returns the visible meters in OrderNo order, with MeterName, MeterID and OrderNo. OrderNo is
    ''' the key taken by the position-based meter lookups below, and UserSystemSet.US_Meter is
    ''' joined with it.
    ''' </summary>
    Public Function getMeterInfo() As DataTable

        Dim Tbl As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            sSelect = "Select MeterName,MeterID,OrderNo from MeterInfo where Visible='1' order by OrderNo"


            Tbl = dbAcc.GetDataTable(sSelect)

            Return Tbl

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Looks up the MeterID of a visible meter by its MeterName. Only the first row read is used,
    ''' so if two visible meters share a name, the one the database returns first wins.
    ''' </summary>
    Public Function getMeterID(ByVal MeterName As String) As String

        Dim Str As String = ""
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            ' Hidden meters (Visible other than '1') are never matched. No match gives an empty
            ' string.
            sSelect = "Select MeterID from MeterInfo where Visible = '1' and MeterName='" & SqlText(MeterName) & "'"

            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)
            If Reader.Read Then
                ' GetString requires a text value. A Null MeterID raises an exception, which the
                ' Catch turns into an empty string after showing the message.
                Str = Reader.GetString(0)
            End If
            Reader.Close()
            Return Str

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' The same lookup keyed by OrderNo instead of the name. OrderNo is inlined as digits, and a
    ''' position with no visible meter gives an empty string.
    ''' </summary>
    Public Function getMeterID(ByVal OrderNo As Integer) As String
        Dim str As String = ""

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = "Select MeterID from MeterInfo where Visible = '1' and OrderNo=" & OrderNo & ""

            Dim reader As OleDb.OleDbDataReader
            reader = dbAcc.ExecuteCmdPar(sSelect)
            If reader.Read Then
                str = reader.GetString(0)
            End If
            reader.Close()
            Return str
        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' No visible meter with this OrderNo gives False, the same value as a non-HID meter.
    ''' </summary>
    Public Function getMeterType(ByVal OrderNo As Integer) As Boolean
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim IsHID As Boolean = False
            Dim sSelect As String = "Select IsHID from MeterInfo where Visible = '1' and OrderNo=" & OrderNo & ""

            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)
            If Reader.Read Then
                ' GetBoolean requires IsHID to be a Boolean column. A Null there throws, and the
                ' Catch returns False, the same as a missing meter.
                IsHID = Reader.GetBoolean(0)
            End If
            Reader.Close()
            Return IsHID

        Catch ex As Exception
            MessageBox.Show(ex.Message)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the UserNo of the visible meter at OrderNo, or 0 when no visible meter sits there or
    ''' the query fails.
    ''' </summary>
    Public Function getMeterUserNo(ByVal OrderNo As Integer) As Integer
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim UserNo As Integer = 0
            Dim sSelect As String = "Select UserNo from MeterInfo where Visible = '1' and OrderNo=" & OrderNo & ""
            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)
            If Reader.Read Then
                ' Convert.ToInt32 accepts any numeric column type, but a Null UserNo makes it
                ' throw, and the Catch then returns 0.
                UserNo = Convert.ToInt32(Reader.GetValue(0))
            End If
            Reader.Close()
            Return UserNo

        Catch ex As Exception
            MessageBox.Show(ex.Message)

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' No visible meter with this MeterID, or a failed query, gives 0.
    ''' </summary>
    Public Function getMeterUserNo(ByVal MeterID As String) As Integer
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim UserNo As Integer = 0

            ' The same as the OrderNo overload, except that the key is the quote-doubled MeterID
            ' text.
            Dim sSelect As String = "Select UserNo from MeterInfo where Visible = '1' and MeterID='" & SqlText(MeterID) & "'"

            Dim Reader As OleDb.OleDbDataReader

            Reader = dbAcc.ExecuteCmdPar(sSelect)

            If Reader.Read Then

                UserNo = Convert.ToInt32(Reader.GetValue(0))
            End If
            Reader.Close()

            Return UserNo

        Catch ex As Exception

            MessageBox.Show(ex.Message)

            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the display name of the visible meter at OrderNo, or an empty string. Together with
    ''' getMeterID(MeterName), it maps a position to a name and the name back to an ID.
    ''' </summary>
    Public Function getMeterName(ByVal OrderNo As Integer) As String

        Dim Str As String = ""

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            sSelect = "Select MeterName from MeterInfo where Visible = '1' and OrderNo=" & OrderNo & ""


            Dim Reader As OleDb.OleDbDataReader

            Reader = dbAcc.ExecuteCmdPar(sSelect)

            If Reader.Read Then

                Str = Reader.GetString(0)

            End If
            Reader.Close()

            Return Str

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try

    End Function
    ''' <summary>
    ''' Returns MeterID, not MeterName, for the meter whose OrderNo equals the user's US_Meter. The
    ''' parameter shadows the UserID field, and this query ignores Visible.
    ''' </summary>
    Public Function getUSSMeterName(ByVal UserID As String) As String

        Dim Str As String = ""

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            ' A user with no UserSystemSet row, or whose US_Meter matches no OrderNo, gives an
            ' empty string. If the user has several settings rows, the first row read wins.
            sSelect = "select MeterID from MeterInfo M, UserSystemSet U where M.OrderNO=U.US_Meter and U.US_UserID='" & SqlText(UserID) & "'"

            Dim Reader As OleDb.OleDbDataReader

            Reader = dbAcc.ExecuteCmdPar(sSelect)

            If Reader.Read Then

                Str = Reader.GetString(0)

            End If
            Reader.Close()

            Return Str

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Returns LI_Context of the English 'ShowType' label with code 1, or an empty string when that
    ''' row is missing or the query fails.
    ''' </summary>
    Public Function getShowType() As String
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String

            ' Always reads the English label with code 1, whatever language the user has chosen.
            sSelect = "Select LI_Context from LanguageItem where LI_Type='ShowType' and LI_Cde=1 and LI_Language='en' "

            Dim Reader As OleDb.OleDbDataReader

            Reader = dbAcc.ExecuteCmdPar(sSelect)
            Dim Str As String = ""
            If Reader.Read Then

                Str = Reader.GetString(0)

            End If
            Reader.Close()

            Return Str

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try
    End Function


    ''' <summary>
    ''' The grouping used for a chart's x axis. The values run 0 to 3 in declaration order.
    ''' </summary>
    Public Enum ChartGroup
        ''' <summary>
        ''' Each chart method turns its GroupStr into a different XAis column. MDate uses MR_Date,
        ''' MTime uses Hour(MR_Time), MWeek uses the WeekDayName label of WeekDay(MR_Date), and
        ''' MSlot uses the 'slot' label of MR_Slot.
        ''' </summary>
        MDate
        MTime
        MWeek
        MSlot
    End Enum
#Region "BG Chart"
    ''' <summary>
    ''' The date range is always applied here; there is no ifAll switch. XAis carries the value each
    ''' point is grouped under.
    ''' </summary>
    Public Function getBGChartScatterData(ByVal GroupStr As GetData.ChartGroup, ByVal strDate As Date, ByVal endDate As Date, ByVal Lang As String) As DataTable

        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            ' Each Case builds a complete query, so a GroupStr outside the four members leaves
            ' sSelect empty when it reaches GetDataTable.
            Select Case GroupStr
                Case ChartGroup.MDate
                    ' MR_Date appears both as XAis and under its own name, so the result has
                    ' separate axis and date columns holding the same value. Points come back
                    ' oldest first, the reverse of the list queries.
                    sSelect = "Select MR_Date as XAis,MR_Date,MR_Time,MR_Value1  " & _
                        " From MResult Where MR_Type = 1  and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#  Order By MR_Date,MR_Time"
                Case ChartGroup.MTime
                    ' Hour gives 0 through 23, so readings from 08:00 to 08:59 on any day in the
                    ' range share XAis 8. Points are sorted by hour before date.
                    sSelect = "Select Hour(MR_Time) as XAis,MR_Date,MR_Time,MR_Value1  " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#  Order By Hour(MR_Time),MR_Date,MR_Time"
                Case ChartGroup.MWeek
                    ' WeekDay without a second argument counts Sunday as 1 through Saturday as 7,
                    ' and that number is matched with the LI_Cde of the WeekDayName labels.
                    sSelect = "Select LI_Context as XAis,MR_Date,MR_Time,MR_Value1  " & _
                        " From MResult,LanguageItem" & _
                        " Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  And MR_Date >= #" & GT(strDate.Date) & _
                       "#    And MR_Date <= #" & GT(endDate.Date) & _
                       "#    And LI_Type = 'WeekDayName'  " & _
                       " And LI_Language = '" & SqlText(Lang) & "' " & _
                       "  And WeekDay(MR_Date) = LI_Cde" & _
                       " Order By WeekDay(MR_Date),MR_Date,MR_Time"
                Case ChartGroup.MSlot
                    ' The slot join drops readings whose slot has no label in Lang. Sorting is by
                    ' the numeric MR_Slot, so slot 10 follows slot 9 even if its label would sort
                    ' first as text.
                    sSelect = "Select LI_Context as XAis,MR_Date,MR_Time,MR_Value1  " & _
                         " From MResult,LanguageItem" & _
                         " Where MR_Type = 1 and " & sShowBGType & _
                         " And MR_UserID = '" & SqlText(UserID) & "' " & _
                          "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#    And LI_Type = 'slot'  " & _
                       " And LI_Language = '" & SqlText(Lang) & "' " & _
                       "  And MR_Slot = LI_Cde" & _
                        " Order By MR_Slot,MR_Date,MR_Time"
            End Select
            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns one row per group with XAis and MR_Avg, where MR_Avg is Jet's AVG of the stored
    ''' MR_Value1. As in getBGChartScatterData, the date range is always applied.
    ''' </summary>
    Public Function getBGChartScatterAVGData(ByVal GroupStr As GetData.ChartGroup, ByVal strDate As Date, ByVal endDate As Date, ByVal Lang As String) As DataTable

        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            Select Case GroupStr
                Case ChartGroup.MDate
                    ' A day with no reading produces no row, so the result has gaps rather than
                    ' zeros. This case has no ORDER BY, so the days come back in whatever order
                    ' the grouped query returns.
                    sSelect = "Select MR_Date as XAis,AVG(MR_Value1) as MR_Avg  " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#  Group By MR_Date "
                Case ChartGroup.MTime
                    ' Readings are averaged by hour of day across every day in the range. Example:
                    ' 100 at 08:10 on one day and 140 at 08:50 on another give a single row with
                    ' XAis 8 and MR_Avg 120. This case has no ORDER BY either.
                    sSelect = "Select Hour(MR_Time) as XAis,AVG(MR_Value1) as MR_Avg  " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#  Group By Hour(MR_Time)"
                Case ChartGroup.MWeek
                    ' Grouping on both LI_Context and WeekDay(MR_Date) is what lets ORDER BY
                    ' WeekDay(MR_Date) appear in this aggregate query, so days come out in weekday
                    ' order, not label order.
                    sSelect = "Select LI_Context as XAis,AVG(MR_Value1) as MR_Avg  " & _
                        " From MResult,LanguageItem" & _
                        " Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  And MR_Date >= #" & GT(strDate.Date) & _
                       "#    And MR_Date <= #" & GT(endDate.Date) & _
                       "#    And LI_Type = 'WeekDayName'  " & _
                       " And LI_Language = '" & SqlText(Lang) & "' " & _
                       "  And WeekDay(MR_Date) = LI_Cde" & _
                       " Group By LI_Context,WeekDay(MR_Date) " & _
                       " Order By WeekDay(MR_Date)"
                Case ChartGroup.MSlot
                    ' MR_Slot joins the GROUP BY for the same reason, so the ORDER BY on slot is
                    ' allowed.
                    sSelect = "Select LI_Context as XAis,AVG(MR_Value1) as MR_Avg  " & _
                         " From MResult,LanguageItem" & _
                         " Where MR_Type = 1 and " & sShowBGType & _
                         " And MR_UserID = '" & SqlText(UserID) & "' " & _
                          "  And MR_Date >= #" & GT(strDate.Date) & _
                        "#    And MR_Date <= #" & GT(endDate.Date) & _
                        "#    And LI_Type = 'slot'   " & _
                        " And LI_Language = '" & SqlText(Lang) & "' " & _
                        "  And MR_Slot = LI_Cde" & _
                        " Group By LI_Context,MR_Slot" & _
                        " Order By MR_Slot"
            End Select
            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Reverse lookup from a label to its code. Several codes with the same text come back as
    ''' several rows.
    ''' </summary>
    Public Function getCDE(ByVal Lang As String, ByVal LIType As String, ByVal Context As String) As DataTable
        Dim LDT As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            ' Context must match LI_Context exactly, apart from quote doubling. An empty table
            ' means no label matched, and Nothing means the query failed.
            sSelect = "select LI_Cde " & _
                          "   from LanguageItem " & _
                            " where LI_Type = '" & SqlText(LIType) & "' " & _
                                "  and LI_Language = '" & SqlText(Lang) & "' " & _
                                "  and LI_Context = '" & SqlText(Context) & "'"

            LDT = dbAcc.GetDataTable(sSelect)
            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Forward lookup from a code to its label in Lang, returned as a one-column table. Cde is
    ''' inlined as digits. An unknown code gives an empty table, and a failure gives Nothing.
    ''' </summary>
    Public Function getContext(ByVal Lang As String, ByVal LIType As String, ByVal Cde As Integer) As DataTable
        Dim LDT As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select LI_Context " & _
                          "   from LanguageItem " & _
                            " where LI_Type =   '" & SqlText(LIType) & "' " & _
                                "  and LI_Language = '" & SqlText(Lang) & "' " & _
                                "  and LI_Cde = " & Cde

            LDT = dbAcc.GetDataTable(sSelect)
            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Returns report rows for the BG list, filtered exactly like getBGDataString for the same
    ''' arguments.
    ''' </summary>
    Public Function getBGReportData(ByVal strDate As Date, ByVal endDate As Date, ByVal slot As Short, ByVal Lang As String, ByVal ifAll As Boolean) As DataTable

        Dim BGTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            ' MR_Value1 keeps its stored type here instead of being turned into text, and
            ' MR_AutoID is not selected.
            sSelect = "select MR_Date,MR_Time,MR_Slot,MR_Value1,LI_Context,MR_Note,MR_MProjCode " & _
                      "   from MResult,LanguageItem " & _
                       " where MR_UserID =     '" & SqlText(UserID) & "'" & _
                       " and MR_Type = 1 and " & sShowBGType & _
                        " and  LI_Type =  'slot'   " & _
                          "  and LI_Language =  '" & SqlText(Lang) & "' " & _
                          "  and MR_Slot = LI_Cde"

            ' With ifAll True, strDate and endDate are ignored. Otherwise both bounds are
            ' inclusive whole days, as in the list query.
            If Not ifAll Then

                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= # " & GT(endDate.Date) & "# "

            End If

            If slot <> 0 Then

                sSelect = sSelect & " and MR_Slot =" & slot.ToString()

            End If

            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"

            BGTable = dbAcc.GetDataTable(sSelect)

            Return BGTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function

#Region "BPProfile"
    Public Function getBPReportData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable

        Dim BPData As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' MR_Type 2 report rows with stored values. Unlike getBPData, there is no CSng on the
            ' first two values, and MR_AutoID and MR_UserID are left out.
            Dim sSelect As String = "select MR_Date,MR_Time" & _
                             ",MR_Value1,MR_Value2" & _
                             ",MR_Value3" & _
                             ",MR_Note,MR_MProjCode " & _
                             "   from MResult " & _
                             " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                  "  and MR_Type = 2 "


            If Not ifAllDate Then

                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & "# "

            End If

            If Not ifAllTime Then

                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                    "  and hour(MR_Time) <= " & endTime.Hour & " "


            End If

            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"

            BPData = dbAcc.GetDataTable(sSelect)

            Return BPData

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
#End Region

#Region "BG Chart "


    ''' <summary>
    ''' Returns chart points like getBGChartScatterData, with three differences: ifAll can drop the
    ''' date range, a non-zero slot limits the points to that slot, and stored MR_Value1 outside 20
    ''' to 600 is excluded. Each point also carries MR_MProjCode.
    ''' </summary>
    Public Function getBGChartScatterData1(ByVal GroupStr As GetData.ChartGroup, ByVal strDate As Date, ByVal endDate As Date, ByVal Lang As String, ByVal slot As Short, ByVal ifAll As Boolean) As DataTable

        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            ' In every case, the date, slot and value filters are appended after the WHERE text
            ' and before the ORDER BY. This clause order matters, since a condition placed after
            ' ORDER BY would break the query.
            Select Case GroupStr
                Case ChartGroup.MDate
                    sSelect = "Select MR_Date as XAis,MR_Date,MR_Time,MR_Value1, MR_MProjCode " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "'"

                    If Not ifAll Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                        "#  and MR_Date <= #" & GT(endDate.Date) & "# "
                    End If

                    ' slot 0 means every slot. MDate and MTime do not join LanguageItem, so there
                    ' a non-zero slot with no label in Lang is still plotted, while MWeek and
                    ' MSlot drop it.
                    If slot <> 0 Then

                        sSelect = sSelect & " and MR_Slot =" & slot.ToString()

                    End If

                    ' Stored MR_Value1 outside 20 to 600 is kept out of charts and statistics. The
                    ' test is on the raw stored value, before any conversion.
                    sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
                    sSelect = sSelect & " Order By MR_Date,MR_Time"
                Case ChartGroup.MTime
                    sSelect = "Select Hour(MR_Time) as XAis,MR_Date,MR_Time,MR_Value1, MR_MProjCode  " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "'"

                    If Not ifAll Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                        "#  and MR_Date <= #" & GT(endDate.Date) & "# "
                    End If

                    If slot <> 0 Then

                        sSelect = sSelect & " and MR_Slot =" & slot.ToString()

                    End If

                    sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
                    sSelect = sSelect & " Order By Hour(MR_Time),MR_Date,MR_Time"
                ' The weekday join and the slot filter combine: each point is still placed by
                ' weekday, and a non-zero slot limits the points to that slot.
                Case ChartGroup.MWeek
                    sSelect = "Select LI_Context as XAis,MR_Date,MR_Time,MR_Value1, MR_MProjCode  " & _
                        " From MResult,LanguageItem" & _
                        " Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  And LI_Type = 'WeekDayName' " & _
                       " And LI_Language = '" & SqlText(Lang) & "' " & _
                       "  And WeekDay(MR_Date) = LI_Cde "

                    If Not ifAll Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                        "#  and MR_Date <= #" & GT(endDate.Date) & "# "
                    End If


                    If slot <> 0 Then

                        sSelect = sSelect & " and MR_Slot =" & slot.ToString()

                    End If

                    sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
                    sSelect = sSelect & " Order By WeekDay(MR_Date),MR_Date,MR_Time"
                Case ChartGroup.MSlot
                    ' With a non-zero slot, every point shares one label, so the chart gets a
                    ' single x position.
                    sSelect = "Select LI_Context as XAis,MR_Date,MR_Time,MR_Value1, MR_MProjCode  " & _
                         " From MResult,LanguageItem" & _
                         " Where MR_Type = 1 and " & sShowBGType & _
                         " And MR_UserID = '" & SqlText(UserID) & "' " & _
                          "  And LI_Type =  'slot'  " & _
                        " And LI_Language = '" & SqlText(Lang) & "' " & _
                        "  And MR_Slot = LI_Cde "

                    If Not ifAll Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                        "#  and MR_Date <= #" & GT(endDate.Date) & "# "
                    End If


                    If slot <> 0 Then

                        sSelect = sSelect & " and MR_Slot =" & slot.ToString()

                    End If

                    sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
                    sSelect = sSelect & " Order By MR_Slot,MR_Date,MR_Time"
            End Select

            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' The averages here are not SQL AVG over stored values. Each value is first converted by
    ''' chFormValue_BG with its row's rounding status, then grouped and averaged in code, so the
    ''' results can differ from getBGChartScatterAVGData for the same range.
    ''' </summary>
    Public Function getBGChartScatterAVGData1(ByVal GroupStr As GetData.ChartGroup, ByVal strDate As Date, ByVal endDate As Date, ByVal Lang As String, ByVal slot As Short, ByVal ifAll As Boolean) As DataTable

        ' ChartTable receives the raw points read from MResult. AVGDataTable is built by hand in
        ' code and is the only table returned.
        Dim ChartTable As New DataTable
        Dim AVGDataTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sQuery As String = ""


            Dim avgDataList As New List(Of List(Of Single)) 'Array of the group by hour data
            Dim XAisList As New List(Of String) 'Array of the XAis
            ' CurXAis holds the label of the run being filled. Labels are compared as text, so for
            ' MDate the comparison uses the date's ToString form in the current culture.
            Dim CurXAis As String = ""

            Dim sOrderBy As String = ""
            Dim sSelect As String = ""

            AVGDataTable = New DataTable
            Dim drAVGData As DataRow = AVGDataTable.NewRow
            Dim xAisColumn As New DataColumn
            ' XAis is a String column even for MDate and MTime, so dates and hours come back as
            ' the text ToString produces, not as Date or number values.
            xAisColumn.DataType = System.Type.GetType("System.String")
            xAisColumn.ColumnName = "XAis"
            AVGDataTable.Columns.Add(xAisColumn)

            xAisColumn = New DataColumn
            ' MR_Avg is a Single column, so each group's average is stored at single precision.
            xAisColumn.DataType = System.Type.GetType("System.Single")
            xAisColumn.ColumnName = "MR_Avg"
            AVGDataTable.Columns.Add(xAisColumn)


            Select Case GroupStr
                Case ChartGroup.MDate

                    ' Only XAis, the stored value and MR_MProjCode are selected, so no date or
                    ' time column reaches the loop below.
                    sSelect = "Select MR_Date as XAis, MR_Value1, MR_MProjCode " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "'"
                    ' The ORDER BY clause is parked in sOrderBy and appended only after the date,
                    ' slot and 20 to 600 filters have joined the WHERE clause.
                    sQuery = sSelect
                    sOrderBy = " Order By MR_Date "
                Case ChartGroup.MTime
                    sSelect = "Select Hour(MR_Time) as XAis, MR_Value1, MR_MProjCode " & _
                        " From MResult Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "'"
                    sQuery = sSelect
                    ' Sorting by Hour(MR_Time) puts every reading of one hour next to the others,
                    ' whatever its date, which the run-based grouping below needs.
                    sOrderBy = " Order By Hour(MR_Time)"
                Case ChartGroup.MWeek
                    sSelect = "Select LI_Context as XAis,MR_Value1, MR_MProjCode  " & _
                        " From MResult,LanguageItem" & _
                        " Where MR_Type = 1 and " & sShowBGType & _
                        " And MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  And LI_Type = 'WeekDayName' " & _
                       " And LI_Language = '" & SqlText(Lang) & "' " & _
                       "  And WeekDay(MR_Date) = LI_Cde "
                    sQuery = sSelect
                    sOrderBy = " Order By WeekDay(MR_Date)"
                Case ChartGroup.MSlot
                    sSelect = "Select LI_Context as XAis,MR_Value1, MR_MProjCode " & _
                         " From MResult,LanguageItem" & _
                         " Where MR_Type = 1 and " & sShowBGType & _
                         " And MR_UserID = '" & SqlText(UserID) & "' " & _
                          "  And LI_Type =  'slot'  " & _
                        " And LI_Language = '" & SqlText(Lang) & "' " & _
                        "  And MR_Slot = LI_Cde "
                    sQuery = sSelect
                    ' MR_Slot sorts numerically, so the groups come out in slot-code order, not in
                    ' label order.
                    sOrderBy = " Order By MR_Slot"
            End Select

            ' The date and slot filters are appended once for every grouping, after each sSelect
            ' has ended in its WHERE conditions.
            If Not ifAll Then

                sQuery = sQuery & " and MR_Date >= #" & GT(strDate.Date) & _
                                "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If

            If slot <> 0 Then

                sQuery = sQuery & " and MR_Slot =" & slot.ToString()


            End If

            ' The 20 to 600 range is tested on the stored value, before chFormValue_BG, so the
            ' same bound holds whatever that call returns.
            sQuery = sQuery + " and MR_Value1 >= 20 and MR_Value1 <= 600"
            ' The ORDER BY must stay last. It is what puts rows with equal XAis next to each
            ' other, and the grouping loop below depends on that.
            ChartTable = dbAcc.GetDataTable(sQuery & sOrderBy)

            ' bFirstTime marks the first row, which opens group 0. The flag is cleared at the end
            ' of every pass, so each later row either extends the current run or opens the next
            ' one.
            Dim bFirstTime As Boolean = True
            Dim iSel As Integer = 0
            'Starting process the avg
            For Each dr As DataRow In ChartTable.Rows
                ' Grouping works on runs of equal XAis text, not on distinct values. Each run
                ' opens a new list at index iSel in avgDataList, parallel to XAisList. Unsorted
                ' input A, A, B, A would give three groups, two of them labelled A. For MWeek and
                ' MSlot the sort is on the code while XAis is the label, so the runs hold only
                ' while each code has one LanguageItem row in Lang.
                If bFirstTime Then 'going to insert default data
                    ' ToString on the XAis value fixes the label text, which is used both for
                    ' comparison and for the output row.
                    CurXAis = dr("XAis").ToString
                    XAisList.Add(CurXAis)
                    avgDataList.Add(New List(Of Single))
                    ' ToString turns MR_MProjCode into text, so a Null code reaches getRoundStatus
                    ' as an empty string. Its result and the raw value both go to chFormValue_BG.
                    avgDataList(0).Add(chFormValue_BG(dr("MR_Value1"), getRoundStatus(dr("MR_MProjCode").ToString)))
                ElseIf CurXAis = dr("XAis").ToString Then
                    avgDataList(iSel).Add(chFormValue_BG(dr("MR_Value1"), getRoundStatus(dr("MR_MProjCode").ToString)))
                Else
                    ' iSel moves on only when the label changes. After the new list is added, iSel
                    ' equals XAisList.Count - 1 and avgDataList.Count - 1, so the Add just below
                    ' lands in the new group.
                    iSel = iSel + 1

                    CurXAis = dr("XAis").ToString
                    XAisList.Add(CurXAis)
                    avgDataList.Add(New List(Of Single))
                    avgDataList(iSel).Add(chFormValue_BG(dr("MR_Value1"), getRoundStatus(dr("MR_MProjCode").ToString)))
                End If
                bFirstTime = False
            Next

            Dim iYAIS As Integer = 0
            ' avgDataList and XAisList always grow together, so one index pairs each label with
            ' its values.
            For iYAIS = 0 To XAisList.Count - 1
                ' One new row per group, added in group order, so AVGDataTable keeps the query's
                ' sort: dates for MDate, hours for MTime, weekday numbers for MWeek and slot codes
                ' for MSlot.
                drAVGData = AVGDataTable.NewRow
                drAVGData("XAis") = XAisList(iYAIS)
                ' Every group has at least one value, because its list is created together with
                ' its first value. calStatistics receives the whole list, and its AVG becomes
                ' MR_Avg.
                drAVGData("MR_Avg") = calStatistics(avgDataList(iYAIS)).AVG
                AVGDataTable.Rows.Add(drAVGData)
            Next

            ' Returns a table with XAis (String) and MR_Avg (Single), one row per run of equal
            ' XAis in query order. When the query returns no rows, the table is empty but still
            ' has both columns.
            getBGChartScatterAVGData1 = AVGDataTable
        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

#End Region


    ''' <summary>
    ''' Only MDate, MTime and MWeek are handled. The averages from getBPChartScatterAVGData1 come
    ''' from SQL AVG on stored MR_Value1 and MR_Value2.
    ''' </summary>
    Public Function getBPChartScatterData1(ByVal GroupStr As GetData.ChartGroup, ByVal Lang As String, ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable

        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            Select Case GroupStr
                Case ChartGroup.MDate

                    ' Stored MR_Value1 and MR_Value2 are returned for each point along with
                    ' MR_MProjCode. The date and hour filters follow getBPData.
                    sSelect = "select MR_Date as XAis,MR_Date,MR_Time,MR_Value1,MR_Value2,MR_MProjCode   " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and MR_Type = 2 "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By MR_Date,MR_Time"
                Case ChartGroup.MTime
                    ' Hour grouping combined with the hour filter: with strTime 09:00 and endTime
                    ' 11:30, XAis can only be 9, 10 or 11.
                    sSelect = "select Hour(MR_Time) as XAis,MR_Date,MR_Time,MR_Value1,MR_Value2,MR_MProjCode   " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and MR_Type = 2 "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By Hour(MR_Time),MR_Date,MR_Time"
                Case ChartGroup.MWeek
                    ' The WeekDayName join drops readings on weekdays that have no label in Lang.
                    sSelect = "select LI_Context as XAis,MR_Date,MR_Time,MR_Value1,MR_Value2,MR_MProjCode   " & _
                        " from MResult,LanguageItem " & _
                        " where MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Type = 2  " & _
                          "  And LI_Type = 'WeekDayName' " & _
                           " And LI_Language = '" & SqlText(Lang) & "' " & _
                         "  And WeekDay(MR_Date) = LI_Cde "

                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By WeekDay(MR_Date),MR_Date,MR_Time"
            End Select

            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Returns per-group averages of MR_Type 2 readings, filtered exactly like
    ''' getBPChartScatterData1, so the averages and the plotted points cover the same readings.
    ''' </summary>
    Public Function getBPChartScatterAVGData1(ByVal GroupStr As GetData.ChartGroup, ByVal Lang As String, ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable
        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            Select Case GroupStr
                Case ChartGroup.MDate

                    ' MR_Avg belongs to MR_Value1 and MR_Avg2 to MR_Value2. Jet's AVG skips Null
                    ' values, so a Null second value reduces only the count behind MR_Avg2.
                    sSelect = "select MR_Date as XAis,AVG(MR_Value1) as MR_Avg" & ",AVG(MR_Value2) as MR_Avg2 " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and MR_Type = 2 "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    ' GROUP BY and ORDER BY are appended only after both optional filters, so the
                    ' WHERE clause is complete before grouping starts.
                    sSelect = sSelect & " Group By MR_Date " & _
                                        " Order By MR_Date "
                Case ChartGroup.MTime
                    sSelect = "select Hour(MR_Time) as XAis,AVG(MR_Value1) as MR_Avg,AVG(MR_Value2) as MR_Avg2 " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and MR_Type = 2 "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "

                    End If

                    sSelect = sSelect & " Group By Hour(MR_Time) " & _
                                        " Order By Hour(MR_Time) "

                Case ChartGroup.MWeek
                    sSelect = "select LI_Context as XAis,AVG(MR_Value1) as MR_Avg,AVG(MR_Value2) as MR_Avg2  " & _
                        " from MResult,LanguageItem " & _
                        " where MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And MR_Type = 2  " & _
                          "  And LI_Type = 'WeekDayName' " & _
                           " And LI_Language = '" & SqlText(Lang) & "' " & _
                         "  And WeekDay(MR_Date) = LI_Cde "

                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    ' Uses the same LI_Context and WeekDay grouping as the BG weekday averages,
                    ' giving one row per weekday label in weekday-number order.
                    sSelect = sSelect & " Group By LI_Context,WeekDay(MR_Date) " & _
                                        " Order By WeekDay(MR_Date)"

            End Select

            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns chart points for thermometer readings, with optional date and hour filters. XAis
    ''' follows the same ChartGroup rules as the other chart methods.
    ''' </summary>
    Public Function getThermoChartScatterData1(ByVal GroupStr As GetData.ChartGroup, ByVal Lang As String, ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable

        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            Select Case GroupStr
                Case ChartGroup.MDate

                    ' Returns thermometer points with the stored MR_Value1. Unlike the BG and BP
                    ' chart points, no MR_MProjCode is selected, and types 60 and 61 are plotted
                    ' together.
                    sSelect = "select MR_Date as XAis,MR_Date,MR_Time,MR_Value1  " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and (MR_Type = 60 or  MR_Type = 61) "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By MR_Date,MR_Time"
                Case ChartGroup.MTime
                    sSelect = "select Hour(MR_Time) as XAis,MR_Date,MR_Time,MR_Value1   " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and (MR_Type = 60  or MR_Type = 61) "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By Hour(MR_Time),MR_Date,MR_Time"
                Case ChartGroup.MWeek
                    ' The WeekDayName join drops readings whose weekday has no label in Lang.
                    sSelect = "select LI_Context as XAis,MR_Date,MR_Time,MR_Value1    " & _
                        " from MResult,LanguageItem " & _
                        " where MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And (MR_Type = 60  or MR_Type = 61)  " & _
                          "  And LI_Type = 'WeekDayName' " & _
                           " And LI_Language = '" & SqlText(Lang) & "' " & _
                         "  And WeekDay(MR_Date) = LI_Cde "

                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Order By WeekDay(MR_Date),MR_Date,MR_Time"
            End Select

            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns per-group thermometer averages, using the same date and hour filters as the point
    ''' query, so each point set and its averages cover the same readings.
    ''' </summary>
    Public Function getThermoChartScatterAVGData1(ByVal GroupStr As GetData.ChartGroup, ByVal Lang As String, ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean) As DataTable
        Dim ChartTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            Select Case GroupStr
                Case ChartGroup.MDate

                    ' Jet's AVG of the stored MR_Value1 per day. No chFormValue_Thermo call is
                    ' made, so these averages are in stored units, unlike the figures from the
                    ' report Sub.
                    sSelect = "select MR_Date as XAis,AVG(MR_Value1) as MR_Avg    " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and (MR_Type = 60 or MR_Type = 61) "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Group By MR_Date  " & _
                                        " Order By MR_Date "
                Case ChartGroup.MTime
                    sSelect = "select Hour(MR_Time) as XAis,AVG(MR_Value1) as MR_Avg    " & _
                    " from MResult " & _
                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                         "  and (MR_Type = 60  or MR_Type = 61)  "


                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    ' Example: with ifAllTime False and hours 6 to 8, at most three rows come
                    ' back, with XAis 6, 7 and 8, each averaged over every day in the range.
                    sSelect = sSelect & " Group By Hour(MR_Time)  " & _
                                        " Order By Hour(MR_Time) "
                Case ChartGroup.MWeek
                    sSelect = "select LI_Context as XAis,AVG(MR_Value1) as MR_Avg    " & _
                        " from MResult,LanguageItem " & _
                        " where MR_UserID = '" & SqlText(UserID) & "' " & _
                       "  And (MR_Type = 60  or MR_Type = 61)  " & _
                          "  And LI_Type = 'WeekDayName' " & _
                           " And LI_Language = '" & SqlText(Lang) & "' " & _
                         "  And WeekDay(MR_Date) = LI_Cde "

                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                            "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    sSelect = sSelect & " Group By LI_Context,WeekDay(MR_Date) " & _
                                        " Order By WeekDay(MR_Date)"

            End Select

            ChartTable = dbAcc.GetDataTable(sSelect)

            Return ChartTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' The parameter shadows the UserID field, so the user chosen in the constructor does not
    ''' apply. The same holds for getUserDataTable, GetUserNo and getUserSystemSetTable.
    ''' </summary>
    Public Function getTarget(ByVal UserID As String) As DataTable
        Dim LDT As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            ' Returns all sixteen target fields of the matching profile. An unknown UserID gives
            ' an empty table, and several profiles with the same UP_UserID give several rows.
            sSelect = "select UP_TargetU,UP_TargetU1,UP_TargetL,UP_TargetL1,UP_Sys_TargetU,UP_Sys_TargetL,UP_Dia_TargetU,UP_Dia_TargetL,UP_Sys_TargetU1,UP_Sys_TargetL1,UP_Dia_TargetU1,UP_Dia_TargetL1," & _
                      " UP_ThermoTargetU,UP_ThermoTargetL, UP_ThermoTargetU1, UP_ThermoTargetL1 " & _
                      "   from UserProfile " & _
                        " where UP_UserID = '" & SqlText(UserID) & "'"

            LDT = dbAcc.GetDataTable(sSelect)
            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function

    Public Function getUserDataTable(ByVal UserID As String) As DataTable
        Dim LDT As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            ' Returns every UserProfile column for the given UP_UserID, or an empty table when the
            ' id is unknown. Nothing comes back only after a failure.
            Dim sSelect As String = "select *   from UserProfile  where UP_UserID = '" & SqlText(UserID) & "'"
            LDT = dbAcc.GetDataTable(sSelect)

            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Returns count, average, max, min and standard deviation as formatted strings over the BG
    ''' readings that pass the 20 to 600 stored-value range. T1 and T2 are then applied to the
    ''' converted value. Only readings whose slot has a 'slot' label in Lang are counted, because of
    ''' the join.
    ''' </summary>
    Friend Sub getBGReportSTData(ByVal strDate As Date, ByVal endDate As Date, _
                               ByVal slot As Short, ByVal Lang As String, _
                               ByVal ifAll As Boolean, _
                               ByVal T1 As Double, ByVal T2 As Double, _
                               ByRef sCount As String, ByRef AVG As String, _
                               ByRef Max As String, ByRef Min As String, _
                               ByRef Stdev As String)

        Dim BGTable As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            ' Returns the same rows as getBGReportData, plus the 20 to 600 stored-value range. The
            ' loop below reads only MR_Value1 and MR_MProjCode.
            sSelect = "select MR_Date,MR_Time,MR_Slot,MR_Value1,LI_Context,MR_Note,MR_MProjCode " & _
                      "   from MResult,LanguageItem " & _
                       " where MR_UserID =     '" & SqlText(UserID) & "'" & _
                       " and MR_Type = 1 and " & sShowBGType & _
                        " and  LI_Type =  'slot'   " & _
                          "  and LI_Language =  '" & SqlText(Lang) & "' " & _
                          "  and MR_Slot = LI_Cde"

            If Not ifAll Then

                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= # " & GT(endDate.Date) & "# "

            End If

            If slot <> 0 Then

                sSelect = sSelect & " and MR_Slot =" & slot.ToString()

            End If

            sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"

            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"

            BGTable = dbAcc.GetDataTable(sSelect)

            ' A one-column Single table holds the chFormValue_BG results that pass T1 and T2, so
            ' DataTable.Compute can aggregate them by name.
            Dim ModifyBGData As New DataTable
            ModifyBGData.Columns.Add("MR_Value", GetType(Single))
            Dim rowData As DataRow
            Dim BGValue As Single = 0
            For i As Integer = 0 To BGTable.Rows.Count - 1
                rowData = ModifyBGData.NewRow
                ' chFormValue_BG gets the raw value together with the round status taken from that
                ' row's own MR_MProjCode, so each reading is handled with its own code.
                BGValue = chFormValue_BG(BGTable.Rows(i)("MR_Value1"), getRoundStatus(BGTable.Rows(i)("MR_MProjCode").ToString))
                Dim MRValue As New Decimal(BGValue)
                Dim MRStatic As Double = MRValue
                ' Same zero-means-unset bounds as the thermometer Sub. Example: T1 = 180 and T2 =
                ' 70 keep 70 through 180 inclusive, while T1 = 180 and T2 = 0 keep values above
                ' 180 only.
                If T1 <> 0 AndAlso T2 = 0 Then
                    If (MRStatic > New Decimal(T1)) Then
                        rowData("MR_Value") = BGValue
                        ModifyBGData.Rows.Add(rowData)
                    End If
                ElseIf T1 = 0 AndAlso T2 <> 0 Then
                    If (MRStatic < New Decimal(T2)) Then
                        rowData("MR_Value") = BGValue
                        ModifyBGData.Rows.Add(rowData)
                    End If
                ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                    If (MRStatic <= New Decimal(T1)) AndAlso (MRStatic >= New Decimal(T2)) Then
                        rowData("MR_Value") = BGValue
                        ModifyBGData.Rows.Add(rowData)
                    End If
                Else
                    rowData("MR_Value") = BGValue
                    ModifyBGData.Rows.Add(rowData)
                End If
            Next
            sCount = ModifyBGData.Rows.Count.ToString()
            AVG = String.Format("{0:N2}", ModifyBGData.Compute("AVG(MR_Value)", String.Empty))
            ' Unlike the thermometer and BP Subs, each N2 string passes through stringDecimal
            ' before the empty test, so the final text is whatever stringDecimal returns.
            AVG = stringDecimal(AVG)
            If AVG = String.Empty Then
                AVG = "0.00"
            End If
            Max = String.Format("{0:N2}", ModifyBGData.Compute("Max(MR_Value)", String.Empty))
            Max = stringDecimal(Max)
            If Max = String.Empty Then
                Max = "0.00"
            End If
            Min = String.Format("{0:N2}", ModifyBGData.Compute("Min(MR_Value)", String.Empty))
            Min = stringDecimal(Min)
            If Min = String.Empty Then
                Min = "0.00"
            End If
            Stdev = String.Format("{0:N2}", ModifyBGData.Compute("Stdev(MR_Value)", String.Empty))
            Stdev = stringDecimal(Stdev)
            If Stdev = String.Empty Then
                Stdev = "0.00"
            End If
        Catch ex As Exception
            ' Here the message box comes before the outputs are cleared. Either way, every ByRef
            ' output ends as an empty string.
            MessageBox.Show(ex.Message)
            Stdev = ""
            Min = Stdev
            Max = Min
            AVG = Max
            sCount = AVG
        End Try
    End Sub

    ''' <summary>
    ''' Here T1 and T2 are tested in SQL on the stored MR_Value1, before chFormValue_BG. The Friend
    ''' Sub of the same name and getBGReportSTData_mmol test the converted value instead, so
    ''' thresholds for this overload are in stored units.
    ''' </summary>
    Public Function getBGReportSTData(ByVal strDate As Date, ByVal endDate As Date, _
                                     ByVal slot As Short, ByVal ifAll As Boolean, _
                                     ByVal T1 As Integer, ByVal T2 As Integer) As DataTable
        Dim BGTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim BGData As New List(Of Single)
            Dim sSelect As String = ""

            ' All five columns, the count VCOU included, are typed Single.
            Dim BGSTData As New DataTable
            Dim BGSTRow As DataRow = BGSTData.NewRow
            Dim BGSTColumn As New DataColumn

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VCOU"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VAvg"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VMAX"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VMIN"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VSD"
            BGSTData.Columns.Add(BGSTColumn)

            ' No LanguageItem join is made, so unlike the Friend Sub, this counts readings whose
            ' slot has no label. A Null MR_Value1 becomes 0, and the 20 to 600 range then drops
            ' it.
            sSelect = "select IIF(IsNull(MR_Value1),0,MR_Value1) as MR_Value1, MR_MProjCode from MResult" & _
                        " where MR_UserID='" & SqlText(UserID) & "'" & _
                              " and MR_Type=1 and " & sShowBGType & ""

            If Not ifAll Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If

            If slot <> 0 Then
                sSelect = sSelect & " and MR_Slot =" & slot.ToString()
            End If

            ' T1 and T2 are Integers inlined as digits. Example: T1 180 and T2 70 add ' and
            ' MR_Value1 <= 180 and MR_Value1 >= 70'.
            If T1 <> 0 AndAlso T2 = 0 Then
                sSelect = sSelect & " and MR_Value1 > " & T1
            ElseIf T1 = 0 AndAlso T2 <> 0 Then
                sSelect = sSelect & " and MR_Value1 < " & T2
            ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                sSelect = sSelect & " and MR_Value1 <= " & T1 & " and MR_Value1 >= " & T2
            End If

            sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
            BGTable = dbAcc.GetDataTable(sSelect)

            ' Every row that passes the SQL filters is converted and kept, and no threshold is
            ' tested again in code.
            For Each dr As DataRow In BGTable.Rows
                BGData.Add(chFormValue_BG(dr("MR_Value1"), getRoundStatus(dr("MR_MProjCode").ToString)))
            Next

            BGSTRow = BGSTData.NewRow

            ' The single statistics row is added whatever calStatistics returns, so on success the
            ' table holds exactly one row.
            Dim BGST As Statistics = calStatistics(BGData)
            BGSTRow("VCOU") = BGST.Count
            ' Only AVG and STD go through Round4To5. MAX and MIN are stored as calStatistics
            ' returns them.
            BGSTRow("VAvg") = Round4To5(BGST.AVG)
            BGSTRow("VMAX") = BGST.MAX
            BGSTRow("VMIN") = BGST.MIN
            BGSTRow("VSD") = Round4To5(BGST.STD)

            BGSTData.Rows.Add(BGSTRow)

            getBGReportSTData = BGSTData

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' T1 and T2 are Double and compared with the value after chFormValue_BG. The 20 to 600 range
    ''' is still applied to the stored value in SQL.
    ''' </summary>
    Public Function getBGReportSTData_mmol(ByVal strDate As Date, ByVal endDate As Date, _
                                    ByVal slot As Short, ByVal ifAll As Boolean, _
                                    ByVal T1 As Double, ByVal T2 As Double) As DataTable
        Dim BGTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim BGData As New List(Of Single)
            Dim sSelect As String = ""

            Dim BGSTData As New DataTable
            Dim BGSTRow As DataRow = BGSTData.NewRow
            Dim BGSTColumn As New DataColumn

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VCOU"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VAvg"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VMAX"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VMIN"
            BGSTData.Columns.Add(BGSTColumn)

            BGSTColumn = New DataColumn
            BGSTColumn.DataType = System.Type.GetType("System.Single")
            BGSTColumn.ColumnName = "VSD"
            BGSTData.Columns.Add(BGSTColumn)

            sSelect = "select IIF(IsNull(MR_Value1),0,MR_Value1) as MR_Value1, MR_MProjCode from MResult" & _
                       " where MR_UserID='" & SqlText(UserID) & "'" & _
                             " and MR_Type=1 and " & sShowBGType & ""

            If Not ifAll Then
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If

            If slot <> 0 Then
                sSelect = sSelect & " and MR_Slot =" & slot.ToString()
            End If

            ' No threshold appears in this SQL. Only the stored-value range is applied here, and
            ' T1 and T2 filter the chFormValue_BG results in the loop.
            sSelect = sSelect & " and MR_Value1 >= 20 and MR_Value1 <= 600"
            BGTable = dbAcc.GetDataTable(sSelect)


            For Each dr As DataRow In BGTable.Rows

                Dim myValue As Single = chFormValue_BG(dr("MR_Value1"), getRoundStatus(dr("MR_MProjCode").ToString))
                Dim MRValue As New Decimal(myValue)
                ' Here MRStatic is compared directly with the Double thresholds, not with New
                ' Decimal(T1) as in the Friend Subs.
                Dim MRStatic As Double = MRValue
                ' T1 and T2 are compared here with the converted value, not the stored MR_Value1.
                ' Zero means an unset bound, and with both zero every reading is added.
                If T1 <> 0 AndAlso T2 = 0 Then
                    If (MRStatic > T1) Then
                        BGData.Add(myValue)
                    End If
                ElseIf T1 = 0 AndAlso T2 <> 0 Then
                    If (MRStatic < T2) Then
                        BGData.Add(myValue)
                    End If
                ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                    If (MRStatic <= T1) AndAlso (MRStatic >= T2) Then
                        BGData.Add(myValue)
                    End If
                Else
                    BGData.Add(myValue)
                End If
            Next

            BGSTRow = BGSTData.NewRow

            ' This has the same one-row shape as the stored-unit overload, so a caller reads VCOU,
            ' VAvg, VMAX, VMIN and VSD the same way from either.
            Dim BGST As Statistics = calStatistics(BGData)
            BGSTRow("VCOU") = BGST.Count
            BGSTRow("VAvg") = Round4To5(BGST.AVG)
            BGSTRow("VMAX") = BGST.MAX
            BGSTRow("VMIN") = BGST.MIN
            BGSTRow("VSD") = Round4To5(BGST.STD)

            BGSTData.Rows.Add(BGSTRow)

            getBGReportSTData_mmol = BGSTData

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' QType picks the column: 1 is MR_Value1 and 2 is MR_Value2, both through chFormValue_BP; 3 is
    ''' MR_Value3. Only QType 1 and 2 apply T1 and T2, and every QType 3 row is kept.
    ''' </summary>
    Friend Sub getBPReportData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean, ByVal T1 As Double, ByVal T2 As Double, ByVal QType As Integer, ByRef sCount As String, ByRef AVG As String, ByRef Max As String, ByRef Min As String, ByRef Stdev As String)

        Dim BPData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' All three values and MR_MProjCode are selected, and QType decides which value feeds
            ' the statistics.
            Dim sSelect As String = "select MR_Date,MR_Time" & _
                             ",MR_Value1,MR_Value2" & _
                             ",MR_Value3" & _
                             ",MR_Note,MR_MProjCode " & _
                             "   from MResult " & _
                             " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                  "  and MR_Type = 2 "

            If Not ifAllDate Then
                'Case day of datetime
                sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                             "#  and MR_Date <= #" & GT(endDate.Date) & "# "
            End If

            If Not ifAllTime Then

                sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                    "  and hour(MR_Time) <= " & endTime.Hour & " "

            End If

            sSelect = sSelect & " Order by MR_Date Desc,MR_Time Desc"
            BPData = dbAcc.GetDataTable(sSelect)

            Dim ModifyBPData As New DataTable
            ModifyBPData.Columns.Add("MR_Value", GetType(Single))
            Dim BPValue As Single = 0
            For i As Integer = 0 To BPData.Rows.Count - 1
                Dim dr As DataRow = ModifyBPData.NewRow
                If QType = 1 Then
                    ' QType 1 reads MR_Value1 and QType 2 reads MR_Value2, each through
                    ' chFormValue_BP with the round status from that row's MR_MProjCode.
                    BPValue = chFormValue_BP(BPData.Rows(i)("MR_Value1"), getRoundStatus(BPData.Rows(i)("MR_MProjCode").ToString))
                ElseIf QType = 2 Then
                    BPValue = chFormValue_BP(BPData.Rows(i)("MR_Value2"), getRoundStatus(BPData.Rows(i)("MR_MProjCode").ToString))
                ElseIf QType = 3 Then
                    ' MR_Value3 skips chFormValue_BP and is parsed from its text with invariant
                    ' number format. A Null value gives empty text, which does not parse and ends
                    ' in the Catch with all outputs empty.
                    BPValue = Single.Parse(BPData.Rows(i)("MR_Value3").ToString, Globalization.CultureInfo.InvariantCulture.NumberFormat)
                End If

                Dim MRValue As New Decimal(BPValue)
                Dim MRStatic As Double = MRValue
                ' Uses the same zero-means-unset bounds and Decimal round trip as the thermometer
                ' Sub. Example: QType 1 with T1 140 and T2 0 keeps only values above 140.
                If QType = 1 Or QType = 2 Then
                    If T1 <> 0 AndAlso T2 = 0 Then
                        If (MRStatic > New Decimal(T1)) Then
                            dr("MR_Value") = BPValue
                            ModifyBPData.Rows.Add(dr)
                        End If
                    ElseIf T1 = 0 AndAlso T2 <> 0 Then
                        If (MRStatic < New Decimal(T2)) Then
                            dr("MR_Value") = BPValue
                            ModifyBPData.Rows.Add(dr)
                        End If
                    ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                        If (MRStatic <= New Decimal(T1)) AndAlso (MRStatic >= New Decimal(T2)) Then
                            dr("MR_Value") = BPValue
                            ModifyBPData.Rows.Add(dr)
                        End If
                    Else
                        dr("MR_Value") = BPValue
                        ModifyBPData.Rows.Add(dr)
                    End If
                Else
                    dr("MR_Value") = BPValue
                    ModifyBPData.Rows.Add(dr)
                End If
            Next
            ' The count and the N2 statistics follow the thermometer Sub, with no stringDecimal
            ' step.
            sCount = ModifyBPData.Rows.Count.ToString()
            AVG = String.Format("{0:N2}", ModifyBPData.Compute("AVG(MR_Value)", String.Empty))
            If AVG = String.Empty Then
                AVG = "0.00"
            End If
            Max = String.Format("{0:N2}", ModifyBPData.Compute("Max(MR_Value)", String.Empty))
            If Max = String.Empty Then
                Max = "0.00"
            End If
            Min = String.Format("{0:N2}", ModifyBPData.Compute("Min(MR_Value)", String.Empty))
            If Min = String.Empty Then
                Min = "0.00"
            End If
            Stdev = String.Format("{0:N2}", ModifyBPData.Compute("Stdev(MR_Value)", String.Empty))
            If Stdev = String.Empty Then
                Stdev = "0.00"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Stdev = ""
            Min = Stdev
            Max = Min
            AVG = Max
            sCount = AVG
        End Try
    End Sub
    ''' <summary>
    ''' Returns one row with VCOU, VAVG, VMAX, VMIN and VSD, computed by Jet on the stored column
    ''' that QType picks, after the date and hour filters.
    ''' </summary>
    Public Function getBPReportSTData(ByVal strDate As Date, ByVal endDate As Date, ByVal strTime As Date, ByVal endTime As Date, ByVal ifAllDate As Boolean, ByVal ifAllTime As Boolean, ByVal T1 As Integer, ByVal T2 As Integer, ByVal QType As Short) As DataTable

        Dim BPSTData As New DataTable
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String = ""
            ' Cases 1 and 2 apply T1 and T2 to MR_Value1 and MR_Value2. Case 3 never applies
            ' thresholds. For any other QType, sSelect stays empty when it reaches GetDataTable.
            Select Case QType
                Case 1
                    ' Same Null-to-0 handling as the thermometer statistics. Count, average and
                    ' spread come straight from stored values, with no chFormValue_BP conversion.
                    sSelect = "select count(*) as VCOU, " & _
                               "IIF(IsNull(Avg(MR_Value1)),0,Avg(MR_Value1)) as VAVG, " & _
                               "IIF(IsNull(Max(MR_Value1)),0,Max(MR_Value1)) as VMAX, " & _
                               "IIF(IsNull(Min(MR_Value1)),0,Min(MR_Value1)) as VMIN, " & _
                               "IIF(IsNull(StDev(MR_Value1)),0,StDev(MR_Value1)) as VSD " & _
                               "   from MResult " & _
                                " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                     "  and MR_Type = 2 "
                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                     "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    If T1 <> 0 AndAlso T2 = 0 Then
                        ' T1 and T2 are Integers inlined as digits and compared with the stored
                        ' MR_Value1. Example: T1 140 and T2 0 add ' and MR_Value1 > 140'.
                        sSelect = sSelect & " and MR_Value1 > " & T1
                    ElseIf T1 = 0 AndAlso T2 <> 0 Then
                        sSelect = sSelect & " and MR_Value1 < " & T2
                    ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                        sSelect = sSelect & " and MR_Value1 <= " & T1 & " and MR_Value1 >= " & T2

                    End If

                ' Case 2 repeats case 1 on MR_Value2, with the same Integer thresholds and the
                ' same Null-to-0 handling.
                Case 2
                    sSelect = "select count(*) as VCOU, " & _
                                                   "IIF(IsNull(Avg(MR_Value2)),0,Avg(MR_Value2)) as VAVG, " & _
                                                   "IIF(IsNull(Max(MR_Value2)),0,Max(MR_Value2)) as VMAX, " & _
                                                   "IIF(IsNull(Min(MR_Value2)),0,Min(MR_Value2)) as VMIN, " & _
                                                   "IIF(IsNull(StDev(MR_Value2)),0,StDev(MR_Value2)) as VSD " & _
                                                   "   from MResult " & _
                                                    " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                                         "  and MR_Type = 2 "
                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                     "  and hour(MR_Time) <= " & endTime.Hour & " "


                    End If

                    If T1 <> 0 AndAlso T2 = 0 Then
                        sSelect = sSelect & " and MR_Value2 > " & T1
                    ElseIf T1 = 0 AndAlso T2 <> 0 Then
                        sSelect = sSelect & " and MR_Value2 < " & T2
                    ElseIf T1 <> 0 AndAlso T2 <> 0 Then
                        sSelect = sSelect & " and MR_Value2 <= " & T1 & " and MR_Value2 >= " & T2

                    End If
                Case 3
                    sSelect = "select count(*) as VCOU, " & _
                                              "IIF(IsNull(Avg(MR_Value3)),0,Avg(MR_Value3)) as VAVG, " & _
                                              "IIF(IsNull(Max(MR_Value3)),0,Max(MR_Value3)) as VMAX, " & _
                                              "IIF(IsNull(Min(MR_Value3)),0,Min(MR_Value3)) as VMIN, " & _
                                              "IIF(IsNull(StDev(MR_Value3)),0,StDev(MR_Value3)) as VSD " & _
                                              "   from MResult " & _
                                               " where MR_UserID = '" & SqlText(UserID) & "' " & _
                                                    "  and MR_Type = 2 "
                    If Not ifAllDate Then

                        sSelect = sSelect & " and MR_Date >= #" & GT(strDate.Date) & _
                                     "#  and MR_Date <= #" & GT(endDate.Date) & "# "

                    End If

                    If Not ifAllTime Then

                        sSelect = sSelect & " and hour(MR_Time) >= " & strTime.Hour & _
                                     "  and hour(MR_Time) <= " & endTime.Hour & " "

                    End If
            End Select

            BPSTData = dbAcc.GetDataTable(sSelect)

            Return BPSTData

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one matching MResult row exists, and False when none does or the
    ''' query fails.
    ''' </summary>
    Public Function ifExist(ByVal ValCount As Integer, ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Boolean

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' A duplicate is any MResult row with the same user, date, time and first value,
            ' whatever its MR_Type. ValCount 2 also compares MR_Value2, and 3 or more compares
            ' MR_Value3. Para must begin with MR_UserID, MR_Date, MR_Time and MR_Value1 in that
            ' order.
            Dim sSelect As String = "Select Count(*) " & _
                    " From MResult " & _
                   " Where MR_UserID = @MR_UserID " & _
                   "   And MR_Date = @MR_Date " & _
                   "   And MR_Time = @MR_Time " & _
                   "   And MR_Value1 = @MR_Value1 "

            ' ValCount of 1 or less compares MR_Value1 only. Each placeholder added here needs its
            ' own entry in Para, after MR_Value1 and in this order.
            If ValCount > 1 Then

                sSelect = sSelect & "   And MR_Value2 = @MR_Value2 "

            End If

            If ValCount > 2 Then

                sSelect = sSelect & "   And MR_Value3 = @MR_Value3 "

            End If
            Dim Reader As OleDb.OleDbDataReader
            ' A Count query returns one row, so after a successful query Read succeeds and the
            ' value is that row's count.
            Reader = dbAcc.ExecuteCmdPar(sSelect, Para)

            Dim iCount As Short = 0

            If Reader.Read Then
                ' A count above 32767 overflows Int16 and lands in the Catch, which reports "not
                ' found".
                iCount = Convert.ToInt16(Reader.GetValue(0))
            End If
            Reader.Close()

            If iCount > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            MessageBox.Show("aaa" & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns True when any profile has the given name, and False when none does or the query
    ''' fails.
    ''' </summary>
    Public Function ifUserNameExist(ByVal username As String) As Boolean


        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' The name is trimmed before quote doubling, so ' abc ' and 'abc' count as the same
            ' name.
            Dim sSelect As String = "Select Count(*) " & _
                    " From UserProfile " & _
                   " Where UP_Name = '" & SqlText(username.Trim) & "'"

            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)
            Dim iCount As Short = 0
            If Reader.Read Then
                iCount = Convert.ToInt16(Reader.GetValue(0))
            End If
            Reader.Close()

            If iCount > 0 Then
                Return True

            Else
                Return False

            End If


        Catch ex As Exception

            MessageBox.Show("check user name error: " & ex.Message)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Returns True when the name is taken by another user. If the name already belongs to the row
    ''' with this UP_AutoID, for example when a user is saved without being renamed, the result is
    ''' False.
    ''' </summary>
    Public Function ifUserIDExist2(ByVal userautoid As Integer, ByVal username As String) As Boolean
        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' First test: does the row with this UP_AutoID already carry the trimmed name? If so,
            ' the name is free for that row, even if other rows hold it too.
            Dim sSelect As String = "Select Count(*) " & _
                    " From UserProfile " & _
                   " Where UP_Name = '" & SqlText(username.Trim) & "' and UP_AutoID=" & userautoid & ""

            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)
            Dim iCount As Short = 0
            If Reader.Read Then
                iCount = Convert.ToInt16(Reader.GetValue(0))
            End If
            Reader.Close()

            If iCount > 0 Then
                Return False
            Else
                ' Otherwise, any profile with the name is a different row, so the name counts as
                ' taken.
                If ifUserNameExist(username.Trim) = True Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception

            MessageBox.Show("check edit user error: " & ex.Message)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' On an empty UserProfile table this returns False without querying.
    ''' </summary>
    Public Function ifUserIDExist(ByVal userid As String) As Boolean

        If Not ifFirstLogin() Then

            Try
                Dim dbAcc As New DBAccess_OleDB(DataDb)

                ' userid is trimmed before the lookup, so spaces around the argument are ignored,
                ' while stored ids with surrounding spaces would not match.
                Dim sSelect As String = "Select Count(*) " & _
                        " From UserProfile " & _
                       " Where UP_UserID = '" & SqlText(userid.Trim) & "'"

                Dim Reader As OleDb.OleDbDataReader
                Reader = dbAcc.ExecuteCmdPar(sSelect)
                Dim iCount As Short = 0
                If Reader.Read Then
                    iCount = Convert.ToInt16(Reader.GetValue(0))
                End If
                Reader.Close()

                If iCount > 0 Then
                    Return True

                Else
                    Return False

                End If


            Catch ex As Exception

                MessageBox.Show("aaa" & ex.Message)
                Return False

            End Try


        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' True only when UserProfile has no rows. A failed query returns False, so errors are treated
    ''' as "not first login".
    ''' </summary>
    Public Function ifFirstLogin() As Boolean
        Try
            ' Counts every UserProfile row with no WHERE clause, so any profile at all makes the
            ' result False.
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sSelect As String = "Select Count(*) " & _
                " From UserProfile "

            Dim Reader As OleDb.OleDbDataReader
            Reader = dbAcc.ExecuteCmdPar(sSelect)

            ' An Int32 here, unlike the Int16 counts elsewhere, so a count above 32767 still
            ' converts.
            Dim iCount As Int32 = 0

            If Reader.Read Then
                iCount = Convert.ToInt32(Reader.GetValue(0))

            End If
            Reader.Close()

            If iCount > 0 Then
                Return False

            Else
                Return True

            End If

        Catch ex As Exception

            MessageBox.Show("aaa" & ex.Message)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' The count is read through the second instance, created after ClearConnect on the first.
    ''' Return Nothing in a Short function yields 0, and so does a count above 32767, which
    ''' overflows Int16.
    ''' </summary>
    Public Function getUserNum() As Short

        Dim iCount As Short

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            dbAcc.ClearConnect()
            dbAcc = New DBAccess_OleDB(DataDb)

            Dim sSelect As String = "Select Count(*) " & _
                " From UserProfile "

            Dim Reader As OleDb.OleDbDataReader

            Reader = dbAcc.ExecuteCmdPar(sSelect)

            iCount = 0

            If Reader.Read Then

                iCount = Convert.ToInt16(Reader.GetValue(0))

            End If
            Reader.Close()

            Return iCount

        Catch ex As Exception

            MessageBox.Show("aaa" & ex.Message)
            Return Nothing

        End Try
    End Function


    ''' <summary>
    ''' Inserts one full reading, including slot, all three values, MR_BGType and MR_MProjCode, and
    ''' returns ExecuteCmd's result, or 0 after a failure.
    ''' </summary>
    Public Function AddResult(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' This is the only insert that writes MR_BGType and MR_MProjCode. A row inserted with
            ' an MR_BGType outside '00', '10' and '20' stays out of the BG lists and charts. The
            ' OLE DB provider binds the @ placeholders by position, not by name, so Para must
            ' follow the column order shown, with the upload time supplied as @MR_Now.
            Dim sInset As String = "Insert into MResult " & _
                    "        (MR_UserID,MR_Date,MR_Time,MR_Slot,MR_Type,MR_Value1,MR_Value2,MR_Value3,MR_BGType,MR_Note,MR_UploadDate,MR_MProjCode)" & _
                    " values (@MR_UserID,@MR_Date,@MR_Time,@MR_Slot,@MR_Type,@MR_Value1,@MR_Value2,@MR_Value3,@MR_BGType,@MR_Note,@MR_Now,@MR_MProjCode ) "

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Inserts one profile. Para must supply all 31 values in the column order listed below.
    ''' Returns ExecuteCmd's result, or 0 after a failure.
    ''' </summary>
    Public Function AddUser(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' Parameter order is positional: UP_Time1 through UP_Time7 come before the systolic,
            ' diastolic and thermometer targets here.
            Dim sInset As String = "Insert into UserProfile " & _
      "      (UP_UserID,UP_Name,UP_Birthdat,UP_Sex,UP_Height" & _
      ",UP_Height1,UP_Height2,UP_Weight,UP_TargetU,UP_TargetU1" & _
      ",UP_TargetL,UP_TargetL1,UP_Time1" & _
      ",UP_Time2" & _
      ",UP_Time3" & _
      ",UP_Time4" & _
      ",UP_Time5" & _
      ",UP_Time6" & _
      ",UP_Time7" & _
        ",UP_Sys_TargetU" & _
        ",UP_Sys_TargetL" & _
        ",UP_Dia_TargetU" & _
        ",UP_Dia_TargetL" & _
        ",UP_Sys_TargetU1" & _
        ",UP_Sys_TargetL1" & _
        ",UP_Dia_TargetU1" & _
        ",UP_Dia_TargetL1" & _
        ",UP_ThermoTargetU" & _
        ",UP_ThermoTargetL" & _
        ",UP_ThermoTargetU1" & _
        ",UP_ThermoTargetL1" & _
      ") " & _
            " values (@UP_UserID" & _
            ",@UP_Name,@UP_Birthdat,@UP_Sex,@UP_Height" & _
            ",@UP_Height1,@UP_Height2" & _
            ",@UP_Weight,@UP_TargetU" & _
            ",@UP_TargetU1,@UP_TargetL" & _
            ",@UP_TargetL1,@UP_Time1" & _
      ",@UP_Time2" & _
      ",@UP_Time3" & _
      ",@UP_Time4" & _
      ",@UP_Time5" & _
      ",@UP_Time6" & _
      ",@UP_Time7" & _
        ",@UP_Sys_TargetU" & _
        ",@UP_Sys_TargetL" & _
        ",@UP_Dia_TargetU" & _
        ",@UP_Dia_TargetL" & _
        ",@UP_Sys_TargetU1" & _
        ",@UP_Sys_TargetL1" & _
        ",@UP_Dia_TargetU1" & _
        ",@UP_Dia_TargetL1" & _
        ",@UP_ThermoTargetU" & _
        ",@UP_ThermoTargetL" & _
        ",@UP_ThermoTargetU1" & _
        ",@UP_ThermoTargetL1" & _
        ") "

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Rewrites every listed column, UP_UserID included, of the row chosen by UP_AutoID. Para holds
    ''' 31 Set values followed by UP_AutoID. A new UP_UserID does not change any MResult or
    ''' UserSystemSet row keyed by the old one.
    ''' </summary>
    Public Function EditUser(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' Here the UP_Time fields come last, after the thermometer targets, and UP_AutoID
            ' closes the list. That is a different order from AddUser, so a collection built in
            ' AddUser order would bind values to the wrong columns.
            Dim sInset As String = "Update UserProfile " & _
                    "   Set UP_UserID   = @UP_UserID, " & _
                        " UP_Name = @UP_Name," & _
                        " UP_Birthdat = @UP_Birthdat," & _
                        " UP_Sex = @UP_Sex," & _
                        " UP_Height = @UP_Height," & _
                        " UP_Height1 = @UP_Height1," & _
                        " UP_Height2 = @UP_Height2," & _
                        " UP_Weight = @UP_Weight," & _
                        " UP_TargetU = @UP_TargetU," & _
                        " UP_TargetU1 = @UP_TargetU1," & _
                        " UP_TargetL  = @UP_TargetL," & _
                        " UP_TargetL1 = @UP_TargetL1," & _
                        " UP_Sys_TargetU = @UP_Sys_TargetU," & _
                        " UP_Sys_TargetL = @UP_Sys_TargetL," & _
                        " UP_Dia_TargetU = @UP_Dia_TargetU," & _
                        " UP_Dia_TargetL = @UP_Dia_TargetL," & _
                        " UP_Sys_TargetU1 = @UP_Sys_TargetU1," & _
                        " UP_Sys_TargetL1 = @UP_Sys_TargetL1," & _
                        " UP_Dia_TargetU1 = @UP_Dia_TargetU1," & _
                        " UP_Dia_TargetL1 = @UP_Dia_TargetL1," & _
                        " UP_ThermoTargetU  = @UP_ThermoTargetU," & _
                        " UP_ThermoTargetL  = @UP_ThermoTargetL," & _
                        " UP_ThermoTargetU1 = @UP_ThermoTargetU1," & _
                        " UP_ThermoTargetL1 = @UP_ThermoTargetL1," & _
                        " UP_Time1 = @UP_Time1," & _
                        " UP_Time2 = @UP_Time2," & _
                        " UP_Time3 = @UP_Time3," & _
                        " UP_Time4 = @UP_Time4," & _
                        " UP_Time5 = @UP_Time5," & _
                        " UP_Time6 = @UP_Time6," & _
                        " UP_Time7 = @UP_Time7" & _
                   " Where UP_AutoID   = @UP_AutoID "


            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' Lists every UP_UserID in UP_Name order, the same order getUserName uses, so the two lists
    ''' line up by position. Profiles with equal names may come back in either order.
    ''' </summary>
    Public Function getUserID() As DataTable
        Dim dtTable As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select UP_UserID from UserProfile "

            sSelect = sSelect & " order by UP_Name"
            dtTable = dbAcc.GetDataTable(sSelect)
            Return dtTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Rows(0) on an empty result throws, which ends in the Catch and returns "". If several
    ''' profiles share the name, the first row returned wins.
    ''' </summary>
    Public Function getUserID(ByVal UserName As String) As String
        Dim dtTable As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select UP_UserID from UserProfile where UP_Name ='" & SqlText(UserName) & "'"

            dtTable = dbAcc.GetDataTable(sSelect)
            ' Convert.ToString turns a Null UP_UserID into an empty string instead of failing.
            Return Convert.ToString(dtTable.Rows(0)("UP_UserID"))

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return ""

        End Try

    End Function


    ''' <summary>
    ''' Returns only the names, sorted, for every profile. A name held by several profiles appears
    ''' once per profile.
    ''' </summary>
    Public Function getUserName() As DataTable
        Dim dtTable As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select UP_Name from UserProfile "

            sSelect = sSelect & " order by UP_Name"
            dtTable = dbAcc.GetDataTable(sSelect)
            Return dtTable

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Inserts one settings row with ten columns. Para must follow the listed order, with
    ''' US_ThermoUnit last. Returns ExecuteCmd's result, or 0 after a failure.
    ''' </summary>
    Public Function AddUserSystemSet(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            Dim sInset As String = "Insert into UserSystemSet " & _
                    " (US_UserID,US_Lang,US_BGUnit,US_Meter,US_UserNo,US_COM,US_BPUnit,US_HeightUnit,US_WeightUnit,US_ThermoUnit)" & _
                    " values (@US_UserID,@US_Lang,@US_BGUnit,@US_Meter,@US_UserNo,@US_COM,@US_BPUnit,@US_HeightUnit,@US_WeightUnit,@US_ThermoUnit) "

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function


    ''' <summary>
    ''' Updates one settings row chosen by US_AutoID and returns ExecuteCmd's result, or 0 after a
    ''' failure.
    ''' </summary>
    Public Function EditUserSystemSet(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer

        Try


            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' US_ThermoUnit takes the placeholder named @US_EARUnit and sits before the height and
            ' weight units, unlike the insert. Binding is by position, so Para order matters, not
            ' the name.
            Dim sInset As String = "Update UserSystemSet " & _
                    "   Set US_UserID   = @US_UserID, " & _
                    "       US_Lang     = @US_Lang, " & _
                    "       US_BGUnit   = @US_BGUnit, " & _
                    "       US_Meter    = @US_Meter, " & _
                    "       US_UserNo    = @US_UserNo, " & _
                    "       US_COM      = @US_COM, " & _
                    "       US_BPUnit   = @US_BPUnit, " & _
                    "       US_ThermoUnit   = @US_EARUnit, " & _
                    "       US_HeightUnit  = @US_HeightUnit, " & _
                    "       US_WeightUnit  = @US_WeightUnit " & _
                   " Where US_AutoID   = @US_AutoID "

            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

    Public Function EditUSSMeter(ByVal Para As System.Data.OleDb.OleDbParameterCollection) As Integer


        Try


            ' Para order: US_Meter, US_COM and US_UserNo for the Set list, then US_UserID for the
            ' WHERE clause.
            Dim dbAcc As New DBAccess_OleDB(DataDb)

            ' The row is keyed by US_UserID, so every UserSystemSet row for that user gets the new
            ' meter, port and user number.
            Dim sInset As String = "Update UserSystemSet" & _
                   " Set  US_Meter    = @US_Meter, " & _
                    "  US_COM      = @US_COM, " & _
                    " US_UserNo      = @US_UserNo " & _
                   " Where US_UserID   = @US_UserID "


            Return dbAcc.ExecuteCmd(sInset, Para)

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Pairs the user's own US_UserNo with the UserNo of the meter chosen in US_Meter. MeterInfo's
    ''' Visible flag is not checked, so a hidden meter still matches.
    ''' </summary>
    Public Function GetUserNo(ByVal UserID As String) As DataTable

        Dim LDT As New DataTable

        Try

            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            ' The join keeps the user's settings only while US_Meter matches a MeterInfo OrderNo.
            ' UserNo is the meter's value and US_UserNo is the user's.
            sSelect = "select US_UserNo, UserNo, US_Meter " & _
                      "   from MeterInfo A,UserSystemSet B " & _
                        " where US_UserID = '" & SqlText(UserID) & "' and A.OrderNo=B.US_Meter"

            LDT = dbAcc.GetDataTable(sSelect)
            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns every UserSystemSet column for the user. The US_AutoID in the result is the key
    ''' EditUserSystemSet expects.
    ''' </summary>
    Public Function getUserSystemSetTable(ByVal UserID As String) As DataTable

        Dim LDT As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String
            sSelect = "select * " & " from UserSystemSet " & " where US_UserID = '" & SqlText(UserID) & "'"
            LDT = dbAcc.GetDataTable(sSelect)
            Return LDT

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try
    End Function


    ''' <summary>
    ''' Builds the text that goes between the # delimiters of a Jet date literal, in year/month/day
    ''' order with no zero padding and no time part. Callers pass .Date, so a time of day never
    ''' reaches the query.
    ''' </summary>
    Public Function GT(ByVal dDate As Date) As String
        ' Month 3 and day 5 give text ending in /3/5, with no leading zeros. Because the year
        ' comes first, the text cannot be read in a day-first or month-first order.
        Return dDate.Year.ToString & "/" & dDate.Month.ToString & "/" & dDate.Day.ToString
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' literal: a name with one quote
    ''' becomes a literal with two, which the query reads back as the single character. Nothing is
    ''' returned as Nothing, and &amp; concatenation then inserts an empty string, so the filter
    ''' compares against ''.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return Value
        End If
        Return Value.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Takes the first row by UP_AutoID. An empty LiveUpdate table throws on Rows(0) and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetLiveUpdateRemotePath() As String
        Dim dtTable As New DataTable

        Try
            Dim dbAcc As New DBAccess_OleDB(DataDb)
            Dim sSelect As String

            sSelect = "select UP_RemotePath from LiveUpdate "

            sSelect = sSelect & " order by UP_AutoID"
            dtTable = dbAcc.GetDataTable(sSelect)
            ' Convert.ToString gives an empty string for a Null path, which looks the same as a
            ' stored empty path.
            Return Convert.ToString(dtTable.Rows(0)("UP_RemotePath"))

        Catch ex As Exception

            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' There is no Try here, so any database error reaches the caller.
    ''' </summary>
    Public Function CheckNewUserID(ByVal userid As String) As Boolean

        ' True means the id is already in UserProfile. Unlike ifUserIDExist, no trim is applied
        ' here, and the first-login check is skipped.
        Dim dbAcc As New DBAccess_OleDB(DataDb)

        Dim sSelect As String = "select count(*) from UserProfile " & _
        " where UP_UserID='" & SqlText(userid) & "'"
        Dim Reader As OleDb.OleDbDataReader
        Reader = dbAcc.ExecuteCmdPar(sSelect)
        Dim iCount As Short = 0
        If Reader.Read Then
            iCount = Convert.ToInt16(Reader.GetValue(0))
        End If
        Reader.Close()

        If iCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns MR_MProjCode of one MResult row, given its MR_AutoID as text, or an empty string.
    ''' </summary>
    Public Function getMProjCode(ByVal resultAutoID As String) As String
        Dim ProjCode As String = ""

        ' The DBAccess_OleDB instance is created before the parse, and since there is no Try, any
        ' database error reaches the caller.
        Dim DBAcc As New DBAccess_OleDB(DataDb)
        Dim autoID As Integer
        ' The argument must parse as an integer and is used as an MResult MR_AutoID. Text that
        ' does not parse gives "" without touching the database, and a missing row also gives "".
        If Not Integer.TryParse(resultAutoID, autoID) Then
            Return ProjCode
        End If
        ProjCode = DBAcc.ExecuteScalar("select MR_MProjCode from MResult where MR_AutoID=" & autoID)
        If ProjCode Is Nothing Then
            ProjCode = ""
        End If

        Return ProjCode
    End Function
End Class
