' Draws a single-bar percentage chart on a chart the caller supplies and sets up its three
' companion labels. OpenBars sizes and styles the first chart area and series, adds one bar only
' for a positive value, then passes the labels to the private helpers for their text, position and
' visibility.
Imports System.Windows.Forms.DataVisualization.Charting
Module clsGeralChart

    Public Sub OpenBars(ByVal sgraph As Chart, ByVal _width As Integer, ByVal _height As Integer, ByVal BarValue As Integer, ByVal TopLabel As Label, ByVal middleLabel As Label, ByVal bottomLabel As Label, ByVal cor As Color)

        With sgraph

            .Height = _height
            .Width = _width
            .ChartAreas(0).AxisY2.Maximum = 0
            .ChartAreas(0).AxisY2.Minimum = 0
            .ChartAreas(0).AxisX.LabelStyle.Enabled = False
            .ChartAreas(0).AxisX.LineColor = Color.White
            .ChartAreas(0).AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 7.5)
            .ChartAreas(0).AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 7.5)
            ' The Y axis is fixed at 0 to 100, matching the percent label. With an interval of 10
            ' this gives ten grid steps.
            .ChartAreas(0).AxisY.Maximum = 100
            .ChartAreas(0).AxisY.Minimum = 0
            .Series(0).XValueMember = "teste"
            .Series(0).YValueMembers = "10"
            .Series(0).Color = cor

            ' A zero or negative value adds no point, so the chart stays empty and keeps its
            ' default grid and tick styling.
            If BarValue > 0 Then
                .Series(0).Points.AddY(BarValue)
                .ChartAreas(0).AxisY.MajorGrid.LineColor = Color.White
                .ChartAreas(0).AxisY.LineColor = Color.White
                .ChartAreas(0).AxisY.MajorTickMark.Enabled = True
                .ChartAreas(0).AxisY.MajorTickMark.LineWidth = 2
                .ChartAreas(0).AxisY.MajorTickMark.LineColor = Color.White
                .ChartAreas(0).AxisY.Minimum = 0
                .ChartAreas(0).AxisY.Interval = 10
                .ChartAreas(0).AxisY.LineColor = Color.Black
                .ChartAreas(0).AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
            End If

            .ChartAreas(0).Area3DStyle.IsRightAngleAxes = True
            .ChartAreas(0).Area3DStyle.WallWidth = 0
            .Legends.Clear()

        End With

        ' Str puts a leading space before non-negative numbers, so 75 becomes " 75 %".
        TopLabel.Text = Str(BarValue) + " " + "%"
        ' The label is hidden here, so the text just set does not show.
        setTopLabel(TopLabel)
        PrintReferLing(middleLabel, bottomLabel)


    End Sub

    Private Sub PrintReferLing(ByVal middleLabel As Label, ByVal bottomLabel As Label)

        ' These fixed texts mark the midpoint and base of the 0 to 100 axis. Their fixed pixel
        ' positions line up only with the chart size and placement they were set for.
        middleLabel.Text = "50"
        middleLabel.Left = 54
        middleLabel.Top = 82

        bottomLabel.Text = "0"
        bottomLabel.Left = 54
        bottomLabel.Top = 143

    End Sub

    Private Sub setTopLabel(ByVal top As Label)


        top.Visible = False
    End Sub

    Public Sub createGrapgLinha3D()

    End Sub

End Module
