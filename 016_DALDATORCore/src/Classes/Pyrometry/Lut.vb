' Builds lookup tables between a signal S and a temperature T from calibration points. CalABCD
' fits the curve S + Kd = Ka·e^(−Kb/(T+Kc)) by searching for the offset Kd. The core CalLut then
' steps through every whole value between the first point and the last accepted point and
' evaluates the fitted curve or its inverse. The point-array overload wraps that core for STpoint
' tables. Points whose S equals T, or whose T does not rise over the previous raw point, are left
' out of the fit.
Namespace Classes.Pyrometry
    Public Class Lut

        ''' <summary>
        ''' Splits the points into S and T arrays and runs the core CalLut. It keeps only rows whose
        ''' S and T are both non-zero, so rows left at zero by an unknown mode, or rounded to zero,
        ''' are dropped. The fitted coefficients and the error come back through the ByRef
        ''' arguments.
        ''' </summary>
        Public Shared Sub CalLut(vSTpointArray As Structures.STpointF(), _
                          ByRef vLutItems As Structures.STpoint(), _
                         ByRef vKa As Double, _
                          ByRef vKb As Double, _
                          ByRef vKc As Double, _
                          ByRef vKd As Double, _
                          ByRef vMaxError As Double, _
                          vMode As Enums.LutCalMode)

            Dim vSIn As Double() = Nothing
            Array.Resize(vSIn, vSTpointArray.Length)
            Dim vTIn As Double() = Nothing
            Array.Resize(vTIn, vSTpointArray.Length)

            For index = 0 To vSTpointArray.Length - 1
                vSIn(index) = vSTpointArray(index).S
                vTIn(index) = vSTpointArray(index).T
            Next

            Dim vSOut() As Integer = Nothing
            Dim vTOut() As Integer = Nothing
            CalLut(vSIn, vTIn, vSOut, vTOut, vKa, vKb, vKc, vKd, vMaxError, vMode)

            Dim vLutColl = New List(Of Structures.STpoint)

            For index = 0 To vSOut.Length - 1
                If vSOut(index) <> 0 AndAlso vTOut(index) <> 0 Then
                    vLutColl.Add(New Structures.STpoint(vSOut(index), vTOut(index)))
                End If
            Next

            vLutItems = vLutColl.ToArray()

            vLutColl.Clear()
            vLutColl = Nothing
        End Sub

        ''' <summary>Calculation of LUT</summary>
        Public Shared Sub CalLut(vSIn As Double(), _
                          vTIn As Double(), _
                         ByRef vSOut As Integer(), _
                          ByRef vTOut As Integer(), _
                          ByRef vMaxError As Double, _
                          vMode As Enums.LutCalMode)

            ' The literal zeros are passed ByRef as temporaries, so the coefficients CalABCD finds
            ' are discarded and only the table and vMaxError reach the caller.
            CalLut(vSIn, vTIn, vSOut, vTOut, 0.0, 0.0, 0.0, 0.0, vMaxError, vMode)
        End Sub

        Public Shared Sub CalLut(vSIn As Double(), _
                          vTIn As Double(), _
                          ByRef vSOut As Integer(), _
                          ByRef vTOut As Integer(), _
                          ByRef vKa As Double, _
                          ByRef vKb As Double, _
                          ByRef vKc As Double, _
                          ByRef vKd As Double, _
                          ByRef vMaxError As Double, _
                          vMode As Enums.LutCalMode)

            Dim intPointCnt As Integer
            ' The fit must run first, because the table values come from the coefficients it sets.
            ' The accepted-point count it returns is not used here.
            Dim PointCnt As Integer = CalABCD(vSIn, vTIn, vKa, vKb, vKc, vKd, vMaxError)
            ' The table ends at the last point CalABCD accepted: rejected points after it are
            ' skipped, so a rejected point in the middle does not cut the table short.
            Dim intLast As Integer = vSIn.Length - 1
            ' For example, with T = 100, 200, 300, 290 the last point does not rise, so intLast
            ' stops at index 2 and the table ends at T 300.
            Do While intLast > 0 AndAlso (vSIn(intLast) = vTIn(intLast) OrElse vTIn(intLast) <= vTIn(intLast - 1))
                intLast -= 1
            Loop

            Dim intHighValue As Integer
            ' SDepT steps through temperatures and computes S, and the other modes step through S.
            ' Assigning the Double bounds to Integer rounds them to the nearest whole number, with
            ' halves going to even.
            If vMode = Enums.LutCalMode.SDepT Then
                'High value from the input array
                intHighValue = vTIn(intLast)
            Else
                intHighValue = vSIn(intLast)
            End If

            Dim intLowValue As Integer 'Low value from the input array
            If vMode = Enums.LutCalMode.SDepT Then
                intLowValue = vTIn(0)
            Else
                intLowValue = vSIn(0)
            End If

            ' The arrays below get intSize + 1 slots, one per whole step; for example, bounds 500
            ' and 1500 give 1001 rows.
            Dim intSize As Integer = intHighValue - intLowValue

            ' ----- Dimensionierung ---------
            Dim vSOutTmp(intSize) As Integer
            Dim vTOutTmp(intSize) As Integer

            intPointCnt = 0
            For e = intLowValue To intHighValue
                Select Case vMode
                    Case Enums.LutCalMode.SDepT
                        ' This evaluates the fitted curve at T = e, and the result is rounded into
                        ' the Integer slot.
                        vSOutTmp(intPointCnt) = (vKa / Math.Exp(vKb / (e + vKc)) - vKd)
                        vTOutTmp(intPointCnt) = e
                    Case Enums.LutCalMode.TDepS
                        vSOutTmp(intPointCnt) = e
                        ' This is the inverse of the SDepT curve, T = Kb/ln(Ka/(S+Kd)) − Kc,
                        ' evaluated at S = e and rounded into the Integer slot.
                        vTOutTmp(intPointCnt) = vKb / Math.Log(vKa / (e + vKd)) - vKc
                    ' Any other mode leaves both slots at zero, and the point-array overload later
                    ' drops those rows.
                    Case Else
                End Select
                intPointCnt += 1
            Next

            vSOut = vSOutTmp
            vTOut = vTOutTmp
        End Sub


        ''' <summary>Berechnet die Koeffizienten einer Gleichung der Art y=Ka* e^(Kb/(s+Kc))-Kd  durch Berechnung</summary>
        Public Shared Function CalABCD(vSIn As Double(), _
                        vTIn As Double(), _
                        ByRef vKa As Double, _
                        ByRef vKb As Double, _
                        ByRef vKc As Double, _
                        ByRef vKd As Double, _
                        ByRef vMaxError As Double) As Integer
            Dim vPrevError, vError, vdeltaError, vErrorAtT1, vErrorAtT2, vErrorAtT3, vKc2, vAvalue, vBvalue, vCvalue, vK As Double
            Dim PointCnt As Short
            Dim vZ As Integer
            Dim vST As Double() = Nothing
            Dim vS As Double() = Nothing
            Dim vSPrimTmp() As Double = Nothing

            ' The curve is solved through points 1, 3 and the last, and point 2 serves as the
            ' check. For that reason at least four accepted points are required after filtering.
            If vSIn Is Nothing OrElse vSIn.Length = 0 OrElse vTIn Is Nothing OrElse vTIn.Length = 0 Then
                Throw New Exception("SIn/TIn  is not initialized or empty !")
            End If

            PointCnt = CShort(vSIn.Length)

            vZ = 0
            ' Counts points whose S differs from T and whose T rises over the previous one. The
            ' fit then takes these accepted points in order.
            For i As Integer = 0 To PointCnt - 1
                If (vSIn(i) <> vTIn(i)) Then
                    If i = 0 Then
                        vZ += 1
                    ElseIf (i > 0) Then
                        If vTIn(i) > vTIn(i - 1) Then
                            vZ += 1
                        End If
                    End If
                End If
            Next i

            PointCnt = CShort(vZ)
            If (PointCnt < 4) Then
                Throw New Exception("Bad SIn !")
            End If

            ' The arrays are 1-based: slot 0 stays unused, and slots 1 to PointCnt hold the
            ' accepted S (vSPrimTmp) and T (vST) in input order.
            ReDim vSPrimTmp(PointCnt), vST(PointCnt), vS(PointCnt)
            Dim intAccepted As Integer = 0
            For i As Integer = 0 To vSIn.Length - 1
                If (vSIn(i) <> vTIn(i)) AndAlso (i = 0 OrElse vTIn(i) > vTIn(i - 1)) Then
                    intAccepted += 1
                    vSPrimTmp(intAccepted) = vSIn(i)
                    vST(intAccepted) = vTIn(i)
                End If
            Next

            ' J and L pick the third and last accepted points. Together with point 1 they fix Kc,
            ' Kb and Ka exactly for a given offset.
            Dim intJ As Short = 3
            Dim intL As Short = PointCnt
            vError = 1000
            vPrevError = 10
            vErrorAtT2 = 0
            ' The offset search starts at zero, with a step of 2% of S at point 2, capped at 1000.
            ' For example, S 30000 gives a step of 600 and S 80000 gives 1000.
            vdeltaError = 0.02 * vSPrimTmp(2)
            If (vdeltaError > 1000) Then
                vdeltaError = 1000
            End If

            Do
                '  calculation of S with an assumed error of vErrorAtT2 at T2
                For iCnt As Integer = 1 To PointCnt
                    vS(iCnt) = vSPrimTmp(iCnt) + vErrorAtT2
                Next

                ' K is a ratio of log S ratios; it cancels Ka and Kb and leaves a linear equation
                ' for Kc, which the next two lines solve.
                vK = Math.Log(vS(1) / vS(intL)) / Math.Log(vS(1) / vS(intJ))
                vCvalue = (vK * vST(intL) * (vST(1) - vST(intJ))) - (vST(intJ) * (vST(1) - vST(intL)))
                vCvalue = vCvalue / (vST(1) - vST(intL) + (vK * (vST(intJ) - vST(1))))
                ' if out of range, try again with increased vErrorAtT2
                If Math.Abs(vCvalue) > 2000 And vdeltaError <> 0 Then
                    GoTo NextStep
                End If
                ' With Kc known, Kb follows from ln(S1/SL) = Kb(T1−TL)/((T1+Kc)(TL+Kc)), and Ka
                ' then follows from point 1.
                vBvalue = (vST(1) + vCvalue) * (vST(intL) + vCvalue) / (vST(1) - vST(intL)) * Math.Log(vS(1) / vS(intL))
                vAvalue = vS(1) * Math.Exp(vBvalue / (vST(1) + vCvalue))

                ' This is the residual at point 2: the temperature the curve gives for its S,
                ' minus its measured T.
                vErrorAtT1 = vBvalue / Math.Log(vAvalue / vS(2)) - vCvalue - vST(2)
                ' Point 4 is checked only when exactly five points were accepted. With four
                ' points, or with six or more, only point 2 counts.
                If (PointCnt = 5) Then
                    vErrorAtT3 = vBvalue / Math.Log(vAvalue / vS(4)) - vCvalue - vST(4)
                    vError = Math.Sqrt(vErrorAtT1 ^ 2 + vErrorAtT3 ^ 2)
                Else
                    vErrorAtT3 = 0.0
                End If

                vError = Math.Sqrt(vErrorAtT1 ^ 2 + vErrorAtT3 ^ 2)

                ' The search stops when the residual is below 0.4, when the step has shrunk below
                ' 0.00001, or when the error no longer changes. The offset at that moment becomes
                ' Kd.
                If (vError < 0.4 Or Math.Abs(vdeltaError) < 0.00001 Or Math.Abs(vError - vPrevError) < 0.0001) Then
                    vKc2 = vErrorAtT2
                    Exit Do ' we found a solution
                End If

                ' in case of larger deviation we decrease the step
                If (vError > vPrevError) Then
                    ' When a step makes the error worse, the offset goes back to the previous
                    ' trial and the step reverses and shrinks. For example, with a previous trial
                    ' of 10, a step of 2 and a worse trial at 12, the offset returns to 10, the
                    ' step becomes −0.667, the offset moves to 11.333, and NextStep then tries
                    ' 10.667 moving down.
                    vErrorAtT2 = vErrorAtT2 - vdeltaError
                    ' A sharp rise in error (a ratio below 0.3) shrinks the step by that ratio,
                    ' which makes it smaller than the usual third.
                    If vPrevError / vError < 0.3 Then
                        vdeltaError = (-vdeltaError) * vPrevError / vError 'decrease the step size !! 
                    Else
                        vdeltaError = -vdeltaError / 3
                    End If
                    vErrorAtT2 = vErrorAtT2 - (2 * vdeltaError)
                End If

NextStep:
                vPrevError = vError
                vErrorAtT2 = vErrorAtT2 + vdeltaError
                ' For example, with S1 = 1000 the offset never drops below −980, so S1 plus the
                ' offset stays at least 20.
                If (vErrorAtT2 < (-0.98 * vSPrimTmp(1))) Then
                    ' otherwise A is negative or zero - unacceptable
                    vErrorAtT2 = -0.98 * vSPrimTmp(1)
                End If
            Loop

            'calculating the maximum error and return values
            If (Math.Abs(vErrorAtT1) > Math.Abs(vErrorAtT3)) Then
                ' Ten times the residual at point 2 or point 4, picked by magnitude; e.g. 0.3
                ' gives 3.0.
                vMaxError = Math.Abs(vErrorAtT1) * 10.0
            Else
                vMaxError = Math.Abs(vErrorAtT3) * 10.0
            End If
            ' Kd is the offset that was added to every S, so S + Kd is the quantity the curve
            ' describes. The return value is the accepted point count.
            vKa = vAvalue
            vKb = vBvalue
            vKc = vCvalue
            vKd = vKc2
            Return PointCnt
        End Function

    End Class
End Namespace
