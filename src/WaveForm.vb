''' <summary>
''' Builds 256-sample byte wave tables for six shapes and sets up the main form's inputs for them.
''' WaveList fills a combo in a fixed order, and that order is the index that waveParameters and
''' waveArray switch on, so all three must stay aligned. waveParameters shows, labels and bounds the
''' two numeric inputs on frmMain; waveArray passes the period count and both input values to the
''' matching generator, which returns a new array with upper bound ASSE_X. The sawtooth, triangle
''' and pulse generators split the table into nrPeriodi runs and spread the division remainder so
''' the runs add up to ASSE_X+1.
''' </summary>
Module WaveForm


    ''' <summary>
    ''' Selecting index 0 right after the first Add can raise the combo's selection-change event
    ''' while only one item exists.
    ''' </summary>
    Public Function WaveList(ByRef cmb As ComboBox)
        cmb.Text = "Sin(x)"
        cmb.Items.Add("Sin(x)")
        cmb.SelectedIndex = 0
        cmb.Items.Add("x * Sin(x)")
        cmb.Items.Add("Cos(20x) * Sin(x)")
        cmb.Items.Add("Sawtooth")
        cmb.Items.Add("Pulse")
        cmb.Items.Add("Triangle")
    End Function

    Public Sub waveParameters(ByVal index As Int16)
        Select Case index
            Case 0
                With frmMain
                    .lblParametro_1.Visible = True
                    .nudParametro_1.Visible = True
                    .lblParametro_1.Text = "Amplitude"
                    ' Amplitude here is peak to peak, 1..256, and the offset bounds are ±127.5,
                    ' half the sample range.
                    .nudParametro_1.Maximum = ASSE_Y + 1
                    .nudParametro_1.Minimum = 1
                    .lblParametro_2.Visible = True
                    .nudParametro_2.Visible = True
                    .lblParametro_2.Text = "Offset"
                    .nudParametro_2.Maximum = ASSE_Y / 2
                    .nudParametro_2.Minimum = -(ASSE_Y / 2)
                End With
            ' Shapes 1 and 2 take only the period count, so both inputs are hidden.
            Case 1
                With frmMain
                    .lblParametro_1.Visible = False
                    .nudParametro_1.Visible = False
                    .lblParametro_2.Visible = False
                    .nudParametro_2.Visible = False
                End With
            Case 2
                With frmMain
                    .lblParametro_1.Visible = False
                    .nudParametro_1.Visible = False
                    .lblParametro_2.Visible = False
                    .nudParametro_2.Visible = False
                End With
            Case 3
                With frmMain
                    .lblParametro_1.Visible = True
                    .nudParametro_1.Visible = True
                    .lblParametro_1.Text = "Amplitude"
                    ' For sawtooth, triangle and pulse, amplitude is measured from the midline,
                    ' bounded to ±126.5 and may be negative, which flips the shape; the default is
                    ' ASSE_Y/4, 63.75.
                    .nudParametro_1.Maximum = ASSE_Y / 2 - 1
                    .nudParametro_1.Minimum = -1 * ASSE_Y / 2 + 1
                    .nudParametro_1.Value = ASSE_Y / 4

                    .lblParametro_2.Visible = True
                    .nudParametro_2.Visible = True
                    .lblParametro_2.Text = "Offset"
                    .nudParametro_2.Maximum = ASSE_Y / 2
                    .nudParametro_2.Minimum = -(ASSE_Y / 2)
                End With
            Case 4
                With frmMain
                    .lblParametro_1.Visible = True
                    .nudParametro_1.Visible = True
                    .lblParametro_1.Text = "Amplitude"
                    .nudParametro_1.Maximum = ASSE_Y / 2 - 1
                    .nudParametro_1.Minimum = -1 * ASSE_Y / 2 + 1
                    .nudParametro_1.Value = ASSE_Y / 4

                    .lblParametro_2.Visible = True
                    .nudParametro_2.Visible = True
                    .lblParametro_2.Text = "DutyCycle"
                    ' The second input becomes a duty-cycle percentage that waveSquare turns into
                    ' the length of the high run.
                    .nudParametro_2.Maximum = 100
                    .nudParametro_2.Minimum = 0
                    .nudParametro_2.Value = 20
                End With
            Case 5
                With frmMain
                    .lblParametro_1.Visible = True
                    .nudParametro_1.Visible = True
                    .lblParametro_1.Text = "Amplitude"
                    .nudParametro_1.Maximum = ASSE_Y / 2 - 1
                    .nudParametro_1.Minimum = -1 * ASSE_Y / 2 + 1
                    .nudParametro_1.Value = ASSE_Y / 4

                    .lblParametro_2.Visible = True
                    .nudParametro_2.Visible = True
                    .lblParametro_2.Text = "Offset"
                    .nudParametro_2.Maximum = ASSE_Y / 2
                    .nudParametro_2.Minimum = -(ASSE_Y / 2)
                End With
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' For index 4, parametro2 is the duty cycle, not an offset; any index outside 0..5 returns
    ''' Nothing.
    ''' </summary>
    Public Function waveArray(ByVal index As Int16, ByVal period As Int16, ByVal parametro1 As Int16, ByVal parametro2 As Int16) As Array
        Select Case index
            Case 0
                Return waveSine(period, parametro1, parametro2)
            Case 1
                Return waveSine_2(period)
            Case 2
                Return waveSine_3(period)
            Case 3
                Return waveSawtooth(period, parametro1, parametro2)
            Case 4
                Return waveSquare(period, parametro1, parametro2)
            Case 5
                Return waveTriangle(period, parametro1, parametro2)
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' The sample is 128 + amplitude/2 * sin + offset, so amplitude is peak to peak. For example,
    ''' amplitude 100 and offset 0 give 178 at the crest and 78 at the trough. A sample outside
    ''' 0..255 is clipped to 0 or 255.
    ''' </summary>
    Private Function waveSine(ByVal nrPeriodi As Int16, ByVal amplitude As Int16, ByVal offset As Integer) As Array
        ' A local table is filled and returned; the shared CommonFunctions.dataTable is not
        ' touched.
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        Dim buff As Double
        Try
            For i As Double = 0 To ASSE_X
                ' The angle advances 2π·nrPeriodi over ASSE_X+1 samples; with nrPeriodi 2, sample
                ' 64 sits at π and gives 128 at offset 0.
                buff = Math.Sin((i * 2 * Math.PI) / (ASSE_X + 1) * nrPeriodi)
                dataTable(i) = Math.Min(Math.Max(CInt(128 - amplitude / 2 + (buff + 1) * amplitude / 2 + offset), 0), ASSE_Y)
            Next
        Catch ex As Exception
        End Try
        Return dataTable
    End Function

    Private Function waveSine_2(ByVal nrPeriodi As Int16) As Array
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        Dim buff As Double
        Dim alt As Single

        ' alt grows 0.5 per sample, so the amplitude rises linearly to 127.5 at sample 255 and
        ' every sample stays within 0..255.
        alt = 0
        For i As Single = 0 To ASSE_X
            buff = Math.Sin((i * 2 * Math.PI) / (ASSE_X + 1) * nrPeriodi)
            ' Math.Round sends halves to even, so sample 0, exactly 127.5, becomes 128.
            dataTable(i) = Math.Round(buff * alt + ASSE_Y / 2, 0)
            alt += 0.5
        Next
        Return dataTable
    End Function

    Private Function waveSine_3(ByVal nrPeriodi As Int16) As Array
        Dim ampiezza As Int16 = 127
        Dim buff As Single
        Dim arrayIndex As Integer = 0
        Dim baseline As Int16 = 127
        Dim full_Tmp As Single
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        ' Each outer pass sweeps 0 to 2π in steps of fullPoints, about 254/nrPeriodi samples, so
        ' the passes together lay down nrPeriodi periods in about 254 samples; entries past the
        ' last one written keep 0.
        Dim fullPoints As Single = (2 * Math.PI) * nrPeriodi / (ASSE_X - 1)

        For i As Integer = 1 To nrPeriodi
            For buff = 0 To (2 * Math.PI) - fullPoints Step fullPoints
                ' A sine envelope filled with 20 faster cycles, scaled by 127 around 127.
                full_Tmp = Math.Round((Math.Cos(20 * buff) * Math.Sin(buff)) * ampiezza + baseline, 0)
                If full_Tmp < 0 Then
                    dataTable(arrayIndex) = 0
                ElseIf full_Tmp > ASSE_Y Then
                    dataTable(arrayIndex) = ASSE_Y
                Else
                    dataTable(arrayIndex) = Math.Round(full_Tmp)
                End If
                arrayIndex += 1
            Next
        Next
        Return dataTable
    End Function

    Private Function waveSawtooth(ByVal nrPeriodi As Int16, ByVal amplitude As Int16, ByVal offset As Integer) As Array
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        Dim resto, step_, counter, count, point As Integer
        Dim colonnaNormale As Boolean
        Dim incr As Integer
        point = 0
        ' Each period gets (ASSE_X+1) \ nrPeriodi samples, plus one extra while resto lasts: to
        ' odd-numbered periods when resto is at most nrPeriodi/2, otherwise to the first resto
        ' periods. nrPeriodi 3 gives runs of 86, 85 and 85; nrPeriodi 10 gives six of 26 and four
        ' of 25, 256 in all. nrPeriodi must be at least 1.
        step_ = (CommonFunctions.ASSE_X + 1) \ nrPeriodi
        resto = (CommonFunctions.ASSE_X + 1) Mod nrPeriodi

        If resto <= nrPeriodi / 2 Then
            colonnaNormale = True
        Else
            colonnaNormale = False
        End If

        For count = 1 To nrPeriodi
            If colonnaNormale = True Then
                If count Mod 2 > 0 And resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            Else
                If resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            End If
            Try
                For counter = 1 To step_ + incr
                    ' For example, with nrPeriodi 3, amplitude 63 and offset 0, the period is 85
                    ' and counter 1 gives Int(65.5) = 65. A sample outside 0..255 is clipped.
                    dataTable(point) = Math.Min(Math.Max(Int(Sawtooth(counter, 0, 127, CommonFunctions.ASSE_X / nrPeriodi, amplitude) + offset), 0), ASSE_Y)
                    ' With the example's numbers, counter 84 gives Int(188.5) = 188 and counter 85
                    ' wraps Modulo to 0, giving 64; an 86th sample wraps to 1 again.
                    point += 1
                Next
            Catch ex As Exception
            End Try
        Next

        Return dataTable

    End Function

    Private Function waveTriangle(ByVal nrPeriodi As Int16, ByVal amplitude As Int16, ByVal offset As Integer) As Array
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        Dim resto, step_, counter, count, point As Integer
        Dim colonnaNormale As Boolean
        Dim incr As Integer
        point = 0
        step_ = (CommonFunctions.ASSE_X + 1) \ nrPeriodi
        resto = (CommonFunctions.ASSE_X + 1) Mod nrPeriodi

        If resto <= nrPeriodi / 2 Then
            colonnaNormale = True
        Else
            colonnaNormale = False
        End If

        For count = 1 To nrPeriodi
            If colonnaNormale = True Then
                If count Mod 2 > 0 And resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            Else
                If resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            End If
            Try
                For counter = 1 To step_ + incr
                    ' With nrPeriodi 1 and amplitude 63 the period is 255: counter 1 has sign -1
                    ' and gives 189, falling to 64 at counter 127; from 128 the sign is +1 and the
                    ' doubled time wraps, so the wave climbs back to 189 at counter 254.
                    dataTable(point) = Math.Min(Math.Max(Int(Triangle(counter, 0, 127, CommonFunctions.ASSE_X / nrPeriodi, amplitude) + offset), 0), ASSE_Y)
                    point += 1
                Next
            Catch ex As Exception
            End Try
        Next

        Return dataTable
    End Function

    Private Function waveSquare(ByVal nrPeriodi As Int16, ByVal amplitude As Int16, ByVal pulse As Int32) As Array
        Dim dataTable(CommonFunctions.ASSE_X) As Byte
        Dim resto, step_, counter, count, point As Integer
        Dim colonnaNormale As Boolean
        Dim incr As Integer

        step_ = (CommonFunctions.ASSE_X + 1) \ nrPeriodi
        resto = (CommonFunctions.ASSE_X + 1) Mod nrPeriodi

        If resto <= nrPeriodi / 2 Then
            colonnaNormale = True
        Else
            colonnaNormale = False
        End If

        For count = 1 To nrPeriodi
            If colonnaNormale = True Then
                If count Mod 2 > 0 And resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            Else
                If resto > 0 Then
                    incr = 1
                    resto -= 1
                Else
                    incr = 0
                End If
            End If
            For counter = 1 To step_ + incr
                ' The high run is Int(ASSE_X/nrPeriodi × pulse/100) samples at the start of each
                ' period, 51 for nrPeriodi 1 and duty 20. Values are ASSE_Y/2 ± amplitude, and
                ' conversion to Byte rounds halves to even, so amplitude 63 gives 190 high and 64
                ' low.
                If counter > Int((CommonFunctions.ASSE_X / nrPeriodi) * (pulse / 100)) Then
                    dataTable(point) = ASSE_Y / 2 - amplitude
                Else
                    dataTable(point) = ASSE_Y / 2 + amplitude
                End If
                point += 1
            Next
        Next

        Return dataTable
    End Function

    Function Sawtooth(ByVal time As Double, ByVal phaseshift As Double, ByVal baselineoffset As Double, ByVal period As Double, ByVal maxamplitude As Double) As Double
        ' Ramps linearly from baselineoffset - maxamplitude at the start of each period toward
        ' baselineoffset + maxamplitude just before it wraps.
        Sawtooth = maxamplitude * (Modulo(time + phaseshift, period) * 2 / period - 1) + baselineoffset
    End Function

    Function Triangle(ByVal time As Double, ByVal phaseshift As Double, ByVal baselineoffset As Double, ByVal period As Double, ByVal maxamplitude As Double) As Double
        ' The sign is -1 in the first half-period and +1 in the second, while the ramp uses
        ' doubled time and so runs twice per period; together they give a fall, then a rise.
        Triangle = IIf(Modulo(time + phaseshift, period) > 0.5 * period, 1, -1) * maxamplitude * (Modulo(2 * time + phaseshift, period) * 2 / period - 1) + baselineoffset
    End Function

    Function Sine(ByVal time As Double, ByVal phaseshift As Double, ByVal baselineoffset As Double, ByVal period As Double, ByVal maxamplitude As Double) As Double
        ' Covers half a sine cycle per period: baselineoffset at the start and baselineoffset +
        ' maxamplitude at mid-period.
        Sine = maxamplitude * Math.Sin(Modulo(time + phaseshift, period) * Math.PI / period) + baselineoffset
    End Function

    Function Modulo(ByVal Quotient As Double, ByVal Divisor As Double) As Double
        ' Fix truncates toward zero, so the result takes the sign of Quotient: Modulo(86, 85) is 1
        ' and Modulo(-1, 85) is -1.
        Modulo = Quotient - Fix(Quotient / Divisor) * Divisor
    End Function

End Module
