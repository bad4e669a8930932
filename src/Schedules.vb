''' <summary>
''' Loads the stored image and snapshot schedules into the schedule panel and saves them back as
''' frequency strings with computed next-run times. An image frequency is a space-separated string:
''' its first word picks Daily, Weekly or Monthly, and for Weekly its third word is the day. For a
''' snapshot frequency, only the second word is read. SaveSchedules saves each frequency before
''' computing its next run, because the next-run routines read the frequency back from storage, not
''' from the form. Day spellings must match across saving, loading and next-run computation.
''' </summary>
Module Schedules
    ''' <summary>
    ''' Both sections are filled before the panel is shown, so the controls already hold the stored
    ''' values when it appears.
    ''' </summary>
    Sub SelectNewSchedule()
        DisabllAllPanels()
        FillImageScheduleInfo()
        FillSnapshotScheduleInfo()
        SetArrows("True", "False", "True", "Set Schedules")
        MainForm.ViewPanel(MainForm.PanelSchedule)

    End Sub
    Sub FillImageScheduleInfo()
        Dim VSplitedFrquncy() As String
        Dim FrequncyValue As String = GetFrequncyValue("Image")
        Dim FirstRunTyem As String = GetNextRunValue("Image")

        ' With no stored image frequency, every control keeps its current state.
        If FrequncyValue <> "" Then
            ' For example, "Weekly Every Friday" splits into "Weekly", "Every" and "Friday", so
            ' index 2 holds the day.
            VSplitedFrquncy = FrequncyValue.Split(" ")
            Select Case VSplitedFrquncy(0)

                Case "Daily"
                    MainForm.RbtDaily.Checked = True
                    ' The picker time comes from the stored next-run value, not from the frequency
                    ' string.
                    MainForm.dtBackupTime.Value = Convert.ToDateTime(FirstRunTyem)

                Case "Weekly"
                    MainForm.RdbWeekly.Checked = True

                    Select Case VSplitedFrquncy(2)
                        ' Each case must include the spelling that SaveNewImageSchdule writes, or
                        ' a saved day would not be found again.
                        Case "Monday", "Mondy"
                            MainForm.RadioButtonMonday.Checked = True
                        Case "Tuseday"
                            MainForm.RadioButtonTuesday.Checked = True
                        Case "Wednesday"
                            MainForm.RadioButtonWednesday.Checked = True
                        Case "Thursday", "Thurday"
                            MainForm.RadioButtonThursday.Checked = True
                        Case "Friday"
                            MainForm.RadioButtonFriday.Checked = True
                        Case "Saturday", "Sutarday"
                            MainForm.RadioButtonSaturday.Checked = True
                        Case "Sunday"
                            MainForm.RadioButtonSunday.Checked = True
                    End Select


                    MainForm.dtBackupTime.Value = Convert.ToDateTime(FirstRunTyem)

                Case "Monthly"
                    MainForm.RdbMontly.Checked = True
                    MainForm.dtBackupTime.Value = Convert.ToDateTime(FirstRunTyem)

            End Select


        End If
    End Sub

    Sub FillSnapshotScheduleInfo()
        Dim VSplitedSnapShotFrquncy() As String
        Dim SnapShotFrequncyValue As String = GetFrequncyValue("SnopShot")

        If SnapShotFrequncyValue <> "" Then
            VSplitedSnapShotFrquncy = SnapShotFrequncyValue.Split(" ")
            ' The second word becomes the index after subtracting one. For example, text "Every 3
            ' hours" selects item 2, so item k must carry the number k+1.
            MainForm.CbSnapShotFrequncy.SelectedIndex() = VSplitedSnapShotFrquncy(1) - 1

        Else
            MainForm.CbSnapShotFrequncy.SelectedIndex() = 0
        End If

    End Sub

    Sub SaveNewImageSchdule()
        Dim NewDayFrequncy As String = ""

        If MainForm.RbtDaily.Checked Then
            With MainForm.dtBackupTime
                ' Only the first word is read back, so the time text after "at" is stored but not
                ' parsed.
                SetFrequncyValue("Image", "Daily at" & .Text)
            End With

        End If
        If MainForm.RdbWeekly.Checked Then
            With MainForm.dtBackupTime
                If MainForm.RadioButtonMonday.Checked Then
                    NewDayFrequncy = "Mondy"
                ElseIf MainForm.RadioButtonTuesday.Checked Then
                    NewDayFrequncy = "Tuseday"
                ElseIf MainForm.RadioButtonWednesday.Checked Then
                    NewDayFrequncy = "Wednesday"
                ElseIf MainForm.RadioButtonThursday.Checked Then
                    NewDayFrequncy = "Thurday"
                ElseIf MainForm.RadioButtonFriday.Checked Then
                    NewDayFrequncy = "Friday"
                ElseIf MainForm.RadioButtonSaturday.Checked Then
                    NewDayFrequncy = "Sutarday"
                ElseIf MainForm.RadioButtonSunday.Checked Then
                    NewDayFrequncy = "Sunday"
                End If
                ' If no day button is checked, this stores "Weekly Every ", whose empty third word
                ' matches no day when loaded.
                SetFrequncyValue("Image", "Weekly Every " & NewDayFrequncy)
            End With
        End If
        If MainForm.RdbMontly.Checked Then
            With MainForm.dtBackupDate
                ' Monthly stores no date; the next-run step takes it from dtBackupDate.
                SetFrequncyValue("Image", "Monthly")
            End With
        End If

    End Sub

    ''' <summary>
    ''' Each frequency is saved before its next run is computed, since the next-run step reads the
    ''' saved value.
    ''' </summary>
    Sub SaveSchedules()
        SaveNewImageSchdule()
        SetNextImageSchedule()

        SaveNewSnopShotSchdule()
        SetNextSnapShotSchedule()

        LoadConfigurationPanl()
    End Sub

    Sub SaveNewSnopShotSchdule()
        ' The combo text is stored verbatim; its second word is later used as a number of hours
        ' and as a list index.
        SetFrequncyValue("SnopShot", MainForm.CbSnapShotFrequncy.Text)
    End Sub
    Sub SetNextImageSchedule()
        Dim NextScheduleValue As DateTime
        Dim VSplitedFrquncy() As String
        Dim FrequncyValue As String = GetFrequncyValue("Image")

        If FrequncyValue <> "" Then
            VSplitedFrquncy = FrequncyValue.Split(" ")
            Select Case VSplitedFrquncy(0)

                Case "Daily"
                    MainForm.RbtDaily.Checked = True
                    ' The next run is the next time the clock reaches the picker time.
                    NextScheduleValue = Today.Add(MainForm.dtBackupTime.Value.TimeOfDay)
                    If NextScheduleValue <= Now Then NextScheduleValue = NextScheduleValue.AddDays(1)

                Case "Weekly"
                    MainForm.RdbWeekly.Checked = True
                    ' The day word as SaveNewImageSchdule writes it; its position is the DayOfWeek.
                    NextScheduleValue = Today.Add(MainForm.dtBackupTime.Value.TimeOfDay)
                    ' Example: today is Wednesday (3) and the word is "Friday" (5), so (5 - 3 + 7)
                    ' Mod 7 = 2 days ahead. Adding 7 keeps the result non-negative when the day
                    ' index is smaller than today's.
                    NextScheduleValue = NextScheduleValue.AddDays((Array.IndexOf(New String() {"Sunday", "Mondy", "Tuseday", "Wednesday", "Thurday", "Friday", "Sutarday"}, VSplitedFrquncy(2)) - NextScheduleValue.DayOfWeek + 7) Mod 7)
                    ' If the target day is today but the time has already passed, the run moves a
                    ' full week on.
                    If NextScheduleValue <= Now Then NextScheduleValue = NextScheduleValue.AddDays(7)

                Case "Monthly"
                    MainForm.RdbMontly.Checked = True
                    NextScheduleValue = MainForm.dtBackupDate.Value.Date.Add(MainForm.dtBackupTime.Value.TimeOfDay)
                    ' Only one month is added, so a date more than a month in the past can still
                    ' be earlier than now.
                    If NextScheduleValue <= Now Then NextScheduleValue = NextScheduleValue.AddMonths(1)

            End Select
        End If
        ' With no stored frequency, the default DateTime is written. The text is produced with the
        ' current culture's format.
        SetNextScheduleTime("Image", Convert.ToString(NextScheduleValue))


    End Sub
    Sub SetNextSnapShotSchedule()
        Dim NextScheduleValue As DateTime
        Dim VSplitedSnapShotFrquncy() As String
        Dim SnapShotFrequncyValue As String = GetFrequncyValue("SnopShot")

        If SnapShotFrequncyValue <> "" Then
            VSplitedSnapShotFrquncy = SnapShotFrequncyValue.Split(" ")
            ' Example: "Every 6" schedules the snapshot six hours from now. The word is converted
            ' implicitly to a number.
            NextScheduleValue = Now().AddHours(VSplitedSnapShotFrquncy(1))
            SetNextScheduleTime("Snapshot", Convert.ToString(NextScheduleValue))
        End If
    End Sub


End Module
