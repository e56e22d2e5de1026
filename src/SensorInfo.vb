''' <summary>
''' Builds the list in three passes over the pairs in paramSensorTable. First, parameters found in
''' Main.params go in checked. Next, every Main.sensors entry goes in unchecked, with its local
''' parameter if one uses it. Last, remaining local parameters go in unchecked with sensor "none".
''' Row order is the initial display order.
''' </summary>
Public Class SensorInfo
    Private Painted As Boolean
    ''' <summary>
    ''' Flat list of parameter,sensor pairs, each followed by a comma, e.g. "A,S1,B,S2,". Split on
    ''' "," gives 5 elements: pairs at even/odd indexes plus an empty last element.
    ''' </summary>
    Public paramSensorTable As String
    ' Temporary
    Private localParams() As String
    Private paramsPutIn As String = ""
    Private paramPutIn As Boolean = False
    Private match As String = ""
    Private paramsIndex As Integer = 0
    Private i As Integer = 0

    Public Sub RedrawGraphs()
        ' -------------------------------------------------------------------------
        ' FAKE PROCEDURE - CALL MAIN.VB VERSION!
        ' Redraws the graphs.
        '---------------------------------------------------------------
        '   09/18/07    Moved here from Main.vb - This entire class is a fake
        ' -------------------------------------------------------------------------
        For Each ctl As Control In Me.Controls()
            ListView1.Update()
            ctl.Refresh()
        Next
    End Sub
    Public Sub InitParamTable()
        paramSensorTable = ""
    End Sub
    Public Sub InitInfoList()
        ListView1.Items.Clear()
    End Sub
    ''' <summary>
    ''' Appends one parameter,sensor pair to paramSensorTable. Lines with the delimiter take fields
    ''' 0 and 2 and need at least 3 fields. Other lines take the first two space-separated words. A
    ''' line matching neither adds nothing.
    ''' </summary>
    Public Sub AddToParamSensorTable(ByVal infoToAdd As String)
        ' Put in parameters into a string so that the parameter can be found
        ' when requested for,. Also, reterive param. name from lvitem.
        ' So... if infoToAdd has the delimiter in it, then get only the
        ' parameter and sensor and put these bits of information in
        ' paramSensorTable. If infoToAdd doesn't have the delimiter in it,
        ' then its a custom line and paramName and sensor should be appended
        '---------------------------------------------------------------
        '   09/21/07    Moving to SensorInfo to help modularize.
        '---------------------------------------------------------------
        ' -------------------------
        ' VARIABLE(S)
        ' -------------------------
        Dim tempArray As String()
        Dim tempArray2 As String()

        Try
            If InStr(infoToAdd, Main.DATADELIMITER) <> 0 Then
                tempArray = infoToAdd.Split(Main.DATADELIMITER)
                If tempArray.Length > 2 Then
                    paramSensorTable = paramSensorTable & tempArray(0) & "," & tempArray(2) & ","
                End If
            ElseIf InStr(infoToAdd, " ") <> 0 Then
                tempArray2 = infoToAdd.Split(" "c)
                If tempArray2.Length >= 2 Then
                    paramSensorTable = paramSensorTable & tempArray2(0) & "," & tempArray2(1) & ","
                End If
            End If
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
        Finally

        End Try
    End Sub
    Public Sub AddToInfoList()
        ' This procedure adds the items in paramSensorTable
        ' obtained during "connection" from the sensor into a listview
        ' for use by the operator.
        '-------------------------------------------------------------------------
        '   03/13/08    Descend INTO parameter array for multiple-parameter sensors
        '   09/21/07    Moving to SensorInfo to help modularize.
        ' -------------------------
        ' VARIABLE(S)
        ' -------------------------
        Dim tempArray As String()
        Dim tempArrayOfSensorInfo As String()
        Dim lvi As ListViewItem
        Dim checkedItem As ListViewItem

        Try
            Try
                ' Split on a Nothing string throws, which is what the message reports. An empty
                ' string does not throw and yields one empty element.
                tempArray = paramSensorTable.Split(","c)
            Catch
                MessageBox.Show("Local Params is empty, try connecting again.")
                Exit Sub
            End Try
            ' First put matching params from the PARAMS.TXT into
            ' the listview
            paramsPutIn = ""
            paramPutIn = False
            match = ""
            paramsIndex = 0
            ' Pairs step by 2, so localParams(i) is a parameter and localParams(i + 1) is its
            ' sensor.
            localParams = paramSensorTable.Split(","c)
            ' Main.params must hold an entry containing ">" to stop this scan. Without it the
            ' index runs past the end and the outer Catch resets the list.
            While (Main.params(paramsIndex).IndexOf(">") = -1)
                i = 0 'Reset location in localParams
                tempArray = Main.params(paramsIndex).Split(","c)
                match = ""
                While i < localParams.Length
                    ' The local name is compared with spaces turned to underscores. match keeps
                    ' the original spelling, which is what the row shows.
                    If tempArray(0) = localParams(i).Trim.Replace(" ", "_") Then
                        match = localParams(i) & "," & localParams(i + 1)
                        Exit While ' Match Found, put it in and get out
                    End If
                    i = i + 2 ' Length of localParams = Length of sensors()
                End While
                If match.Length > 0 Then
                    ' We have a match... get additional info from SENSORS.TXT for this
                    ' parameter model
                    i = 1
                    paramPutIn = False
                    ' Main.sensors index 0 is never compared, here or in the second pass. The scan
                    ' stops at the first entry containing ">".
                    While (Main.sensors(i).IndexOf(">") = -1)
                        tempArrayOfSensorInfo = Main.sensors(i).Split(","c)
                        ' There is no Exit While, so every sensors entry with this model adds
                        ' another checked row for the same parameter.
                        If tempArrayOfSensorInfo(0) = match.Substring(match.IndexOf(",") + 1) Then
                            ' Put in a checked entry with proper information
                            paramsPutIn = paramsPutIn & match.Substring(0, match.IndexOf(",")) & ","
                            ' Sensor fields 4, 6, 5, 1 fill SRF, FW Ver., Port No., Serial #.
                            ' Field 6 comes before 5 to match the column order.
                            checkedItem = New ListViewItem(New String() {match.Substring(0, match.IndexOf(",")), tempArrayOfSensorInfo(0), tempArrayOfSensorInfo(4), tempArrayOfSensorInfo(6), tempArrayOfSensorInfo(5), tempArrayOfSensorInfo(1)})
                            checkedItem.Checked = True
                            ListView1.Items.Add(checkedItem)
                            paramPutIn = True
                        End If
                        i = i + 1
                    End While
                End If
                ' IndexOf(",") > 0 requires a non-empty parameter name. An empty match gives -1,
                ' and an empty name gives 0.
                If paramPutIn = False And match.IndexOf(",") > 0 Then
                    paramsPutIn = paramsPutIn & match.Substring(0, match.IndexOf(",")) & ","
                    ' Put in a checked entry with no detail for custom parameters
                    checkedItem = New ListViewItem(New String() {match.Substring(0, match.IndexOf(",")), "none"})
                    checkedItem.Checked = True
                    ListView1.Items.Add(checkedItem)
                End If
                ' Now, put in all the custom parameter entries, those params that
                ' did not come back from the "connect" search, but exist in the
                ' local.source. Make sure that the custom params are not put
                ' in again (something else from the params list) that were already
                ' put in by the params.txt list.
                If paramPutIn = False And match.IndexOf(",") <= 0 Then
                    paramsPutIn = paramsPutIn & ""
                End If
                paramsIndex = paramsIndex + 1
            End While

            ' Next, put matching sensors from the OEM's SENSORS.TXT into
            ' the listview and check off those that have the units in the 
            ' local .SOURCE file and include the port the parameter is located on.
            paramsIndex = 1
            While Main.sensors(paramsIndex).IndexOf(">") = -1
                tempArray = Main.sensors(paramsIndex).Split(","c)
                i = 0 'Reset location in localParams
                paramPutIn = False
                ' i + 1 < Length keeps the sensor index in range. The trailing empty element is
                ' never read as a parameter here.
                While i + 1 < localParams.Length
                    If (i = localParams.Length) Then
                        paramPutIn = True
                        ' This is a substring test, so a name contained in any name already added
                        ' counts as present.
                        If paramsPutIn.IndexOf(localParams(i)) = -1 Then 'If the paramName is not already there then add it
                            paramsPutIn = paramsPutIn & localParams(i) & ","

                            lvi = New ListViewItem(New String() {localParams(i), tempArray(0), tempArray(4), tempArray(6), tempArray(5), tempArray(1)})
                            ListView1.Items.Add(lvi)
                            Exit While
                        End If
                    ElseIf tempArray(0) = localParams(i + 1) Then ' Match Found? Then grab info
                        ' Set even when the parameter is already listed, so the sensor is not
                        ' added again as an unassigned row.
                        paramPutIn = True
                        If Array.IndexOf(paramsPutIn.Split(","c), localParams(i)) = -1 Then 'If the paramName is not already there then add it
                            paramsPutIn = paramsPutIn & localParams(i) & ","

                            lvi = New ListViewItem(New String() {localParams(i), tempArray(0), tempArray(4), tempArray(6), tempArray(5), tempArray(1)})
                            ListView1.Items.Add(lvi)
                            Exit While
                        End If
                    End If
                    i = i + 2 ' Length of localParams = Length of sensors()
                End While
                If Not paramPutIn Then
                    ' The sensor is not used by any local parameter, so its Parameter cell is left
                    ' blank.
                    lvi = New ListViewItem(New String() {"", tempArray(0), tempArray(4), tempArray(6), tempArray(5), tempArray(1)})
                    ListView1.Items.Add(lvi)
                End If
                paramsIndex = paramsIndex + 1
            End While

            ' Then, put in all the custom parameter entries, those params that
            ' did not come back from the "connect" search, but exist in the
            ' local.source. Make sure that the custom params are not put
            ' in again (something else from the List) that were already
            ' put in by the params.txt list.
            i = 0
            While i < localParams.Length
                'If we haven't added the localParams to the listview already and we're not already
                'in between on the line then add this blank line 
                If Array.IndexOf(paramsPutIn.Split(","c), localParams(i)) = -1 Then
                    paramsPutIn = paramsPutIn & localParams(i) & ","
                    ' Put in an unchecked entry with no detail for custom parameters
                    lvi = New ListViewItem(New String() {localParams(i), "none"})
                    ListView1.Items.Add(lvi)
                End If
                i = i + 2 ' Length of localParams = Length of sensors()
            End While
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.TRACEONLY)
            ' Resends only the first command before "|" and clears the list and table, so
            ' collection can start over.
            If Main.commandsToExecute.IndexOf("|") <> -1 Then
                Main.SendSerialData(Main.commandsToExecute.Substring(0, Main.commandsToExecute.IndexOf("|")))
            Else
                Main.SendSerialData(Main.commandsToExecute)
            End If
            ListView1.Items.Clear()
            paramSensorTable = ""
        Finally
        End Try
    End Sub

    Private Sub SensorInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try
            ' Scaling applies only at height 800, from the 240x320 design. E.g. myWidth 480 moves
            ' Left 122 to 244. Painted stops a second Load from scaling again.
            If Not Painted And Main.myHeight = 800 Then
                For Each ctlControl As Control In Me.Controls()
                    ctlControl.Left = CInt(ctlControl.Left * Main.myWidth / 240)
                    ctlControl.Top = CInt(ctlControl.Top * Main.myHeight / 320)
                    ctlControl.Height = CInt(ctlControl.Height * Main.myHeight / 320)
                    ctlControl.Width = CInt(ctlControl.Width * Main.myWidth / 240)
                    ' Size the control's child controls (such as textboxes in a control box)
                    For Each ctlSubControls As Control In ctlControl.Controls()
                        ctlSubControls.Left = CInt(ctlSubControls.Left * Main.myWidth / 240)
                        ctlSubControls.Top = CInt(ctlSubControls.Top * Main.myHeight / 320)
                        ctlSubControls.Height = CInt(ctlSubControls.Height * Main.myHeight / 320)
                        ctlSubControls.Width = CInt(ctlSubControls.Width * Main.myWidth / 240)
                    Next
                    ' Get column widths of the listview the same
                    If ctlControl.Name = "ListView1" Then
                        Dim lvh As ListView = CType(ctlControl, ListView)
                        For Each ColHeader As System.Windows.Forms.ColumnHeader In lvh.Columns
                            ' Column headers are not controls, so their widths are scaled here
                            ' separately.
                            ColHeader.Width = CInt(ColHeader.Width * Main.myWidth / 240)
                        Next
                    End If
                Next
                Painted = True
                Me.Refresh()
            End If
            i = 0
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
            ' Something went wrong while collecting sensors
            ' Try again
            Main.SendSerialData("p")
            ListView1.Items.Clear()
            paramSensorTable = ""
            Exit Sub
        End Try
    End Sub

    Private Sub OKbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKbutton.Click
        ' Continue on
        '---------------------------------------------------------------
        '   09/21/07    Moved here from Main.vb - This entire class is a fake
        ' -------------------------------------------------------------------------
        Try
            ' DialogResult is set before Close so the caller of ShowDialog reads OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CanButton.Click
        ' Halt connect command and start program.
        '---------------------------------------------------------------
        '   09/21/07    Moved here from Main.vb - This entire class is a fake
        ' -------------------------------------------------------------------------
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Up.Click
        Dim index As Integer
        Dim itm As ListViewItem
        Dim i As Integer

        Try
            For Each index In ListView1.SelectedIndices
                itm = ListView1.Items(index)
                ' The top row cannot move up. Reselecting at index - 1 lets repeated clicks keep
                ' moving the same row.
                If index > 0 Then
                    ListView1.Items.Remove(itm)
                    ListView1.Items.Insert(index - 1, itm)
                    For i = index - 1 To ListView1.Items.Count - 1
                        itm = ListView1.Items(i)
                    Next
                    ListView1.Update()
                    ListView1.Items.Item(index - 1).Selected = True
                End If
                ListView1.Focus()
            Next
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    Private Sub Down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Down.Click
        Dim index As Integer
        Dim itm As ListViewItem
        Dim i As Integer
        Try
            For Each index In ListView1.SelectedIndices
                itm = ListView1.Items(index)
                ' The last row cannot move down.
                If index <> ListView1.Items.Count - 1 Then
                    ListView1.Items.Remove(itm)
                    ListView1.Items.Insert(index + 1, itm)
                    For i = index To ListView1.Items.Count - 1
                        itm = ListView1.Items(i)
                    Next
                    ListView1.Update()
                    ListView1.Items.Item(index + 1).Selected = True
                End If
                ListView1.Focus()
            Next
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub
End Class
