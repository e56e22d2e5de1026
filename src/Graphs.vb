''' <summary>
''' Hosts the Graph controls, two visible at a time, and holds the write position and wrap flag that
''' every Graph reads when it paints.
''' </summary>
Public Class Graphs

    Dim Painted As Boolean
    Public IsGraphInitialized As Boolean      ' true if a graph was initialized

    Public firstTimeLoaded As Boolean = True
    ''' <summary>
    ''' Graph treats currentStart - 1 as the newest reading. InitGraphs resets this to 0.
    ''' </summary>
    Public currentStart As Integer = 1


    Public graphArrayFull As Boolean = False ' This flag says that the array has wrapped around and is filled up but starting at Zero

    ''' <summary>
    ''' An upper bound of 32 gives 33 slots, 0 to 32.
    ''' </summary>
    Public GraphArray(32) As Graph      ' My new Array of graph pannels

    '   Initialize new graph values
    '   intialize current scale and current location data
    Public Sub SetUpGraph(ByVal index As Integer, ByVal nameString As String, ByVal scale As String)
        Try
            GraphArray(index) = New Graph
            GraphArray(index).sensorTitle = nameString            ' Set the graphs title.
            Try
                ' Parsing falls back in steps: the whole string, then the string without its last
                ' character, then its first four characters, then 2. E.g. "1.5x" becomes 1.5 and
                ' "2.25ab" becomes 2.25.
                GraphArray(index).scalingFactor = Convert.ToDecimal(scale)  ' just in case there is a typo in the ini file
            Catch excException As Exception
                Try
                    If (scale.Length > 0) Then
                        scale = scale.Substring(0, (scale.Length - 1))
                        GraphArray(index).scalingFactor = Convert.ToDecimal(scale)
                    Else
                        ' An empty string is only logged, leaving scalingFactor at 0.
                        Main.HandleError(nameString, excException, Main.LOGASEXC)
                    End If
                Catch excTrimmed As Exception
                    Try
                        If (scale.Length > 0) Then
                            ' Substring throws when fewer than four characters remain, which lands
                            ' in the final default of 2.
                            scale = scale.Substring(0, 4)
                            GraphArray(index).scalingFactor = Convert.ToDecimal(scale)
                        Else
                            Main.HandleError(nameString, excTrimmed, Main.LOGASEXC)
                        End If
                    Catch excFirstFour As Exception
                        ' all else fails default to something else
                        GraphArray(index).scalingFactor = 2
                    End Try
                End Try
            End Try
            ' Adding the graph to Controls shows it. PlaceGraphs sets where it sits.
            Me.Controls.Add(GraphArray(index))
            IsGraphInitialized = True
        Catch excException As Exception
            Main.HandleError(Me.Name, excException, Main.LOGASEXC)
        End Try

    End Sub
    '  Initialize the graphs array
    ' set graph is not initialized
    ' remove all graphs
    ' set counters to zero
    Public Sub InitGraphs()
        Dim index As Integer
        Try
            currentStart = 0
            For index = 0 To (GraphArray.Length - 1)
                Me.Controls.Remove(GraphArray(index))
                If GraphArray(index) IsNot Nothing Then GraphArray(index).Dispose()
                GraphArray(index) = Nothing
            Next
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    Public Sub RedrawGraphs()
        Dim childControl As Control

        Try
            ' This includes the scroll bar and the button. Each Graph repaint reads the current
            ' shared position.
            For Each childControl In Me.Controls
                childControl.Refresh()         'Refresh ea. status panel
            Next
        Catch excException As Exception
            Main.HandleError(Me.Name, excException, Main.LOGASEXC)
        End Try
    End Sub

    Private Sub Graphs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Const ORG_HEIGHT As Integer = 320      '  This constant overcomes the problem of information lost when using Dimensioned variables.
        Const ORG_WIDTH As Integer = 240       '  Needed to prevent controls from disappearing off edge of HP5500 screen.

        Dim tempControl As Control
        Dim tempControl1 As Control
        Dim ListControl As ListView
        Dim ListColumn As ColumnHeader

        Try
            ' Determine if we have already painted the screen
            ' Since we are scaling the form this is true other wise.  The form is also scaled when this
            ' event is fired.  This then causes another repaint which causes another scale
            ' it is an infinite loop.  Thus the check.
            If Not (Painted) And (Main.myHeight = 800) Then
                ' The layout is designed for 240 by 320 and is rescaled only for an 800 pixel high
                ' screen. Each dimension is multiplied by myHeight / 320 or myWidth / 240, e.g.
                ' Top 9 becomes 22.5, which rounds to even as 22.
                For Each tempControl In Me.Controls

                    tempControl.Left = System.Math.Round(tempControl.Left * Main.myWidth / ORG_WIDTH)
                    tempControl.Top = System.Math.Round(tempControl.Top * Main.myHeight / ORG_HEIGHT)
                    tempControl.Height = System.Math.Round(tempControl.Height * Main.myHeight / ORG_HEIGHT)
                    tempControl.Width = System.Math.Round(tempControl.Width * Main.myWidth / ORG_WIDTH)

                    ' Only one level below the form's children is scaled. Deeper controls keep
                    ' their size.
                    For Each tempControl1 In tempControl.Controls()
                        tempControl1.Left = System.Math.Round(tempControl1.Left * Main.myWidth / ORG_WIDTH)
                        tempControl1.Top = System.Math.Round(tempControl1.Top * Main.myHeight / ORG_HEIGHT)
                        tempControl1.Height = System.Math.Round(tempControl1.Height * Main.myHeight / ORG_HEIGHT)
                        tempControl1.Width = System.Math.Round(tempControl1.Width * Main.myWidth / ORG_WIDTH)
                    Next
                    ' Only a child named ListView1 gets its column widths scaled.
                    If tempControl.Name = "ListView1" Then
                        ListControl = CType(tempControl, ListView)
                        For Each ListColumn In ListControl.Columns
                            ListColumn.Width = System.Math.Round(ListColumn.Width * Main.myWidth / ORG_WIDTH)
                        Next
                    End If

                Next

                ' Set before Refresh so the scaling runs once per form instance.
                Painted = True
                Me.Refresh()
            End If


            ' Set up the scroll bar
            VScrollBar1.Minimum = 0
            VScrollBar1.SmallChange = 1
            VScrollBar1.LargeChange = 2
            ' PlaceGraphs indexes every slot from 0 to Maximum, so each one needs a Graph. With
            ' LargeChange 2 the user can scroll to at most Maximum - 1, which keeps Value + 1
            ' within Maximum.
            VScrollBar1.Maximum = Main.numberOfSensorParams     ' This is the number of graphs on the screen.
            VScrollBar1.Value = 0

            PlaceGraphs()                                       ' Show screen full of graphs.

        Catch excException As Exception
            Main.HandleError(Me.Name, excException, Main.LOGASEXC)
        End Try

    End Sub


    Private Sub Graphs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    End Sub

    ' Every time the value of the scroll bar changes this routine is called.  Basically it hides all the graphs
    ' except the ones displayed in this scrolls value.
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.ValueChanged
        Try
            PlaceGraphs()
        Catch excException As Exception
            Main.HandleError(Me.Name, excException, Main.LOGASEXC)
        End Try

    End Sub

    ' This routine shows the user the number of graphs on this screen.  It resets all the graph positions and uses
    ' the scroll bars value to show the first graph on the screen.  It sizes them so that two graphs are shown.
    Private Sub PlaceGraphs()
        Dim NavIndex As Integer
        Try
            If (GraphArray(0) Is Nothing) Then
                For NavIndex = 0 To VScrollBar1.Maximum
                    If GraphArray(NavIndex) IsNot Nothing Then GraphArray(NavIndex).Hide()
                Next
            Else

                ' hide graphs that are up front
                For NavIndex = 0 To VScrollBar1.Value - 1
                    GraphArray(NavIndex).Hide()
                Next

                ' On every page, graphs before Value are hidden, the two at Value and Value + 1
                ' are shown, and the rest are hidden.
                GraphArray(VScrollBar1.Value).Location = New Point(5, 9)         ' Place graph in top left corner.
                GraphArray(VScrollBar1.Value).Show()

                ' The second slot sits below the first using graph 0's height, e.g. 126 + 9 = 135
                ' before scaling, so all graphs are assumed to be the same height.
                GraphArray(VScrollBar1.Value + 1).Location = New Point(5, GraphArray(0).Height() + 9)  ' Place next graph below other one.
                GraphArray(VScrollBar1.Value + 1).Show()

                ' hide graphs that are behind
                For NavIndex = VScrollBar1.Value + 2 To VScrollBar1.Maximum
                    GraphArray(NavIndex).Hide()
                Next
            End If
        Catch excException As Exception
            Main.HandleError(Me.Name, excException, Main.LOGASEXC)
        End Try

    End Sub

    Private Sub Button2_Click_1(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ' This routine simply hides this form.  It winds up being the return button.
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Hiding rather than closing keeps the form and its graphs' data for the next time it is
        ' shown.
        Me.Hide()
    End Sub
End Class
