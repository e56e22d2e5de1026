''' <summary>
''' Draws one sensor's history onto its own surface, reading the write position (currentStart) and
''' the wrap flag (graphArrayFull) from the Graphs form that every graph shares.
''' </summary>
Public Class Graph

    Public NUMOFPOINTS As Integer = 100                         ' This is the max number of data points available in the graphs screen.

    Public sensorTitle As String                                ' Summary information about this graph.
    Public scalingFactor As Decimal
    ''' <summary>
    ''' With NUMOFPOINTS as the upper bound this holds 101 elements, 0 to 100, and Main's ring uses
    ''' them all: currentStart runs from 0 to NUMOFPOINTS before it wraps. The size is fixed when
    ''' the graph is created, so changing NUMOFPOINTS later does not resize it.
    ''' </summary>
    Public dataSet(NUMOFPOINTS) As Decimal                      ' This holds the data points to be plotted.


    Private Sub Graph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim linePen As New Pen(Drawing.Color.Red)
        Dim GraphBrush As Brush = New SolidBrush(Drawing.Color.White)
        Dim currentScaleUpper As Decimal = 0
        Dim currentScaleLower As Decimal = 0
        Dim NEWvalue As Decimal
        Dim currentY As Decimal
        ' Horizontal step per point, e.g. a 135 pixel wide box over 100 points gives 1.35 pixels.
        Dim locationOffset As Decimal = GraphPicture1.Width / NUMOFPOINTS           ' This is used to plot data points across the width of the column.
        Dim currentOffset As Decimal                                                ' As new vertical areas appear this offset increments accordingly to provide the horizontal scroll affect.
        Dim lastIndex As Integer                             ' This is the last index to be plotted with data in graph picturebox. 
        Dim GraphicMeLine As Graphics                        ' This is the final graphic object where drawing happens.
        Dim downScale As Decimal

        ' Graph treats currentStart - 1 as the newest reading, so the window starts centred on it,
        ' e.g. newest 20 with scalingFactor 2 gives 18 to 22.
        If Graphs.currentStart > 0 Then   ' we know what numbers where going to use
            currentScaleUpper = dataSet(Graphs.currentStart - 1) + scalingFactor
            currentScaleLower = dataSet(Graphs.currentStart - 1) - scalingFactor
        Else
            currentScaleUpper = dataSet(NUMOFPOINTS) + scalingFactor
            currentScaleLower = dataSet(NUMOFPOINTS) - scalingFactor
        End If

        GraphSensorType.Text = sensorTitle      ' Set the title of this graph box accordingly.

        GraphicMeLine = Me.CreateGraphics()
        ' Lines are drawn on the control itself, so the picture box is hidden to keep it from
        ' painting over them. It only supplies the plotting rectangle.
        GraphPicture1.Hide()
        GraphicMeLine.FillRectangle(GraphBrush, GraphPicture1.Left + 0, GraphPicture1.Top + 0, GraphPicture1.Width, GraphPicture1.Height)       ' This sets the background and effectively clears

        ' Determine the last stop in the picture box.  If the array is not yet full then this is the last index of the array.
        If Not Graphs.graphArrayFull Then
            lastIndex = Graphs.currentStart - 1
        Else
            lastIndex = NUMOFPOINTS
        End If

        ' Fewer than two points cannot form a line, so nothing is plotted and the labels keep
        ' their previous text.
        If lastIndex > 0 Then
            ' We must calculate the max so that we can scale the graph
            ' We must also dertermine the min again for the same reason
            For i As Integer = 0 To lastIndex

                NEWvalue = dataSet(i)     ' This is the next data point to be plotted.

                ' A value within scalingFactor of the top edge pushes that edge to value +
                ' scalingFactor, so the range only widens. Because of the Else, a value that
                ' raised the top is not tested against the bottom.
                If NEWvalue >= (currentScaleUpper - scalingFactor) Then     ' Found a new max          
                    currentScaleUpper = NEWvalue + scalingFactor   ' must take into account incoming value
                Else
                    If NEWvalue <= (currentScaleLower + scalingFactor) Then
                        currentScaleLower = NEWvalue - scalingFactor   ' must take into account incoming value
                    End If
                End If

            Next
            ' This is at least 2 * scalingFactor, so it is nonzero only while scalingFactor is
            ' above zero.
            downScale = currentScaleUpper - currentScaleLower       ' This is used later to scale the picture box

            ' Determine where the end of the box is.  We will start drawing after this location.
            currentOffset = GraphPicture1.Left + GraphPicture1.Width - 1  ' need to get the end of the graphics area

            ' Shift the lines from old location to previous slot
            ' By keeping this inplace we have a continuous run.  If we started in the middle when the array is full
            ' then the run would not be continous from the last data point to the beginning.

            For i As Integer = Graphs.currentStart - 1 To 1 Step -1
                ' Walks from the newest reading back to index 0, drawing right to left one step
                ' per segment.
                NEWvalue = (dataSet(i - 1) - currentScaleLower) / downScale    ' Always get prev vl scaled
                ' Maps the fraction of the range to a pixel row, with 0 at the bottom, e.g. Bottom
                ' 113, Height 86 and fraction 0.5 give 113 - 43 - 1 = 69.
                NEWvalue = GraphPicture1.Bottom - (NEWvalue * GraphPicture1.Height) - 1      ' Calculate previous point

                currentY = (dataSet(i) - currentScaleLower) / downScale
                currentY = GraphPicture1.Bottom - (currentY * GraphPicture1.Height) - 1
                GraphicMeLine.DrawLine(linePen, CInt(currentOffset - locationOffset), CInt(NEWvalue), CInt(currentOffset), CInt(currentY))
                currentOffset = currentOffset - locationOffset

            Next
            ' Once wrapped, the oldest readings from currentStart to the end are drawn further
            ' left, so the newest point stays at the right edge.
            If (Graphs.graphArrayFull) Then
                ' Shift the rest of the points so that we have a continous line connecting from the beginning (eg. this is the same thing just pushed to the end)

                ' Unless currentStart is 0, the first segment links the top slot to index 0.
                For i As Integer = (NUMOFPOINTS - 1 + Math.Sign(Graphs.currentStart)) To Graphs.currentStart Step -1

                    NEWvalue = (dataSet(i) - currentScaleLower) / downScale    ' Always get prev vl scaled
                    NEWvalue = GraphPicture1.Bottom - (NEWvalue * GraphPicture1.Height) - 1      ' Calculate previous point

                    currentY = (dataSet((i + 1) Mod (NUMOFPOINTS + 1)) - currentScaleLower) / downScale
                    currentY = GraphPicture1.Bottom - (currentY * GraphPicture1.Height) - 1
                    GraphicMeLine.DrawLine(linePen, CInt(currentOffset - locationOffset), CInt(NEWvalue), CInt(currentOffset), CInt(currentY))
                    currentOffset = currentOffset - locationOffset

                Next
            End If

            ' Finally lets show the max, min, and current values

            GraphMaxLabel.Text = graphScale(currentScaleUpper)
            ' Show the latest data point as opposed to data at curernt screen
            If Graphs.currentStart = 0 Then
                ' The newest reading is the one before currentStart, in the top slot.
                GraphCurLabel.Text = graphScale(dataSet(NUMOFPOINTS))
            Else
                GraphCurLabel.Text = graphScale(dataSet(Graphs.currentStart - 1))
            End If
            GraphMinLabel.Text = graphScale(currentScaleLower)

        End If
        linePen.Dispose()
        GraphBrush.Dispose()
        GraphicMeLine.Dispose()


    End Sub

    ' This logic below does some rounding to provide less cluttered Gui.  A calculation results in 
    ' either an integer or one having two decimals.  This code is used to roundoff the number while
    ' trying to preserve as much of the real value as possible.
    Private Function graphScale(ByVal scale As Decimal) As Decimal
        ' Determine if we should round off
        If scale < 1000 Then
            ' Rounds to halves above 100, quarters above 10 and eighths otherwise, negative values
            ' included, e.g. 123.37 gives 123.5, 12.37 gives 12.25 and 3.1 gives 3.125.
            If scale > 100 Then
                ' calculate two decimal places
                scale = scale * 2
                ' Math.Round on Decimal rounds halves to even, so 100.25 doubles to 200.5, rounds
                ' to 200 and shows as 100.
                scale = Math.Round(scale)
                scale = scale / 2
                Return Math.Round(scale, 1)
            ElseIf (scale > 10) Then
                scale = scale * 4
                scale = Math.Round(scale)
                scale = scale / 4
                Return Math.Round(scale, 2)
            Else
                scale = scale * 8
                scale = Math.Round(scale)
                scale = scale / 8
                Return Math.Round(scale, 3)
            End If
        Else
            ' Values of 1000 and above are rounded to a whole number.
            Return Math.Round(scale)
        End If
    End Function

End Class
