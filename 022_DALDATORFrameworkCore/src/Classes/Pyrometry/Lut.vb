Namespace Classes.Pyrometry
    Public Class Lut


        ''' <summary>
        ''' Copies the point pairs into separate signal and temperature arrays and fits the curve,
        ''' then keeps only table rows where neither value is 0.
        ''' </summary>
        Public Shared Sub CalLut(ByVal vSTpointArray() As Structures.STpointF, ByRef vLutItems() As Structures.STpoint, ByRef vKa As Double, ByRef vKb As Double, _
                                 ByRef vKc As Double, ByRef vKd As Double, ByRef vMaxError As Double, ByVal vMode As Enums.LutCalMode)

            Dim SIn() As Double = Nothing
            Array.Resize(SIn, vSTpointArray.Length)

            Dim TIn() As Double = Nothing
            Array.Resize(TIn, vSTpointArray.Length)


            Dim I As Integer
            For I = 0 To vSTpointArray.Length - 1
                SIn(I) = vSTpointArray(I).S
                TIn(I) = vSTpointArray(I).T
            Next

            Dim Sout() As Integer = Nothing
            Dim Tout() As Integer = Nothing

            CalLut(SIn, TIn, Sout, Tout, vKa, vKb, vKc, vKd, vMaxError, vMode)

            Dim Tmp As New List(Of Structures.STpoint)

            For R As Integer = 0 To Sout.Length - 1
                ' Dropped rows make the returned table shorter than the computed range.
                If Sout(R) = 0 OrElse Tout(R) = 0 Then Continue For
                Tmp.Add(New Structures.STpoint(Sout(R), Tout(R)))
            Next

            vLutItems = Tmp.ToArray
            Tmp.Clear()
            Tmp = Nothing
        End Sub

        Public Shared Sub CalLut(ByVal vSIn() As Double, ByVal vTIn() As Double, ByRef vSOut() As Integer, ByRef vTOut() As Integer, _
                                 ByRef vMaxError As Double, ByVal vMode As Enums.LutCalMode)
            Dim vKa As Double = 0F
            Dim vKb As Double = 0F
            Dim vKc As Double = 0F
            Dim vKd As Double = 0F

            CalLut(vSIn, vTIn, vSOut, vTOut, vKa, vKb, vKc, vKd, vMaxError, vMode)
        End Sub


        ''' <summary>
        ''' Builds one row per integer step from the first to the last valid input on the
        ''' independent axis. SDepT steps temperature and computes signal, TDepS steps signal and
        ''' computes temperature.
        ''' </summary>
        Public Shared Sub CalLut(ByVal vSIn() As Double, ByVal vTIn() As Double, ByRef vSOut() As Integer, ByRef vTOut() As Integer, _
                                 ByRef vKa As Double, ByRef vKb As Double, ByRef vKc As Double, ByRef vKd As Double, _
                                 ByRef vMaxError As Double, ByVal vMode As Enums.LutCalMode)
            Dim Tmp As Integer = CalABCD(vSIn, vTIn, vKa, vKb, vKc, vKd, vMaxError)
            ' The table ends at the last point CalABCD accepted: rejected points after it are
            ' skipped, so a rejected point in the middle does not cut the table short.
            Dim Last As Integer = vSIn.Length - 1
            Do While Last > 0 AndAlso (vSIn(Last) = vTIn(Last) OrElse vTIn(Last) <= vTIn(Last - 1))
                Last -= 1
            Loop

            Dim UpperBound As Integer
            If vMode = Enums.LutCalMode.SDepT Then
                UpperBound = vTIn(Last) 'Max Temp
            Else
                UpperBound = vSIn(Last) 'Max Signal
            End If


            Dim LowerBound As Integer
            If vMode = Enums.LutCalMode.SDepT Then
                LowerBound = vTIn(0) 'Min Temp
            Else
                LowerBound = vSIn(0) 'Min Signal
            End If

            ' A VB array is sized by its upper index, so bounds 600 and 1200 give 601 rows.
            Dim Length As Integer = UpperBound - LowerBound

            Dim Sout(Length) As Integer
            Dim Tout(Length) As Integer

            Dim I As Integer = 0


            For R As Integer = LowerBound To UpperBound
                Select Case vMode
                    Case Enums.LutCalMode.SDepT
                        ' Fitted signal for temperature R: S = A / exp(B / (T + C)) - D, rounded
                        ' to an integer.
                        Sout(I) = ((vKa / Math.Exp(vKb / (R + vKc))) - vKd)
                        Tout(I) = R
                    Case Enums.LutCalMode.TDepS
                        Sout(I) = R
                        ' Inverse of the same curve, T = B / ln(A / (S + D)) - C. S + D must stay
                        ' above zero for the logarithm.
                        Tout(I) = vKb / Math.Log(vKa / (R + vKd)) - vKc
                End Select
                I = I + 1
            Next R

            vSOut = Sout
            vTOut = Tout

        End Sub


        ''' <summary>
        ''' Solves for the ABCD constants for fitting function: T = ((A / exp(B / (S + C)) - D), given 4 data pairs (s,T): (S1, T1), (S2, T2), (S3, T3), (S4, T4).
        ''' </summary>
        ''' <param name="vSIn">        S1, S2, S3, S4 </param>
        ''' <param name="vTIn">        T1, T2, T3, T4 </param>
        ''' <param name="vKa">     Solved for A </param>
        ''' <param name="vKb">     Solved for B </param>
        ''' <param name="vKc">     Solved for C </param>
        ''' <param name="vKd">     Solved for D </param>
        ''' <param name="vMaxError"> Max calibration error for (S2, T2) or (S3, T3), whichever is larger. </param>
        ''' <returns>Number of valid data pairs. An error is raised if an input is empty or has less than 4 valid pairs.</returns>
        Public Shared Function CalABCD(vSIn() As Double, vTIn() As Double, ByRef vKa As Double, ByRef vKb As Double, _
                                       ByRef vKc As Double, ByRef vKd As Double, ByRef vMaxError As Double) As Integer

            Dim S() As Double = Nothing
            Dim T() As Double = Nothing
            Dim U() As Double = Nothing

            ' Throws when either input is missing or empty.
            If vSIn Is Nothing OrElse vSIn.Length = 0 OrElse vTIn Is Nothing OrElse vTIn.Length = 0 Then
                Throw New Exception("SIn/TIn  is not initialized or empty !")
            End If

            Dim B2, B1, Ka, Kd, save, H, W, Wmin, delH, Ps2, Ps4, E1, E2 As Double
            Dim N, I, A, C As Short

            ':::::::   Have to reduce data size to only pairs of valid values ::::::

            N = vSIn.Length

            Dim L As Integer = 0

            ' This loop counts pairs whose signal differs from the temperature and whose
            ' temperature exceeds the previous entry; only these pairs are fitted below.
            For I = 0 To N - 1
                If vSIn(I) <> vTIn(I) Then
                    ' Skip over any data points for which SIn = TIn 
                    If I = 0 OrElse I > 0 AndAlso vTIn(I) > vTIn(I - 1) Then
                        L += 1 ' Ignore data points for which TIn is not greater than the previous value. 
                    End If
                End If
            Next

            N = CShort(L)

            ' Four constants need at least four pairs.
            If N < 4 Then Throw New Exception("Bad SIn !")

            ' These arrays are 1-based, and index 0 stays unused.
            ReDim U(N), S(N), T(N)


            ' U holds signals and S holds temperatures of the accepted pairs.
            L = 0
            For I = 0 To vSIn.Length - 1 ' Reduce arrays U, S and T, starting at 1 so code agrees with notes. 
                If vSIn(I) <> vTIn(I) AndAlso (I = 0 OrElse vTIn(I) > vTIn(I - 1)) Then
                    L += 1
                    U(L) = vSIn(I)
                    S(L) = vTIn(I)
                End If
            Next

            ' :::::: Initialize Variables. ::::::

            A = 3
            ' Points 1, 3 and N fix the curve exactly. Point 2, and point 4 when N = 5, measure
            ' its error.
            C = N ' From now on, work only with the first and last members of the reduced arrays. 

            H = 1000
            save = 10

            Wmin = 0

            ' The first background step is 2% of the second signal, capped at 1000, e.g. 20000
            ' gives 400.
            delH = 0.02 * U(2)
            If delH > 1000 Then delH = 1000

            Do  ' :::::: Start Outer Do Loop. ::::::

                ' Every pass through the loop the assumed background is changed by delH 

                For I = 1 To N
                    T(I) = U(I) + Wmin ' Add background held for this pass. 
                Next

                ' This log ratio removes B1, leaving B2 linear in the three chosen temperatures.
                W = Math.Log(T(1) / T(C)) / Math.Log(T(1) / T(A))   ' Calculate factors W. 

                B2 = W * S(C) * (S(1) - S(A)) - S(A) * (S(1) - S(C))
                B2 = B2 / (S(1) - S(C) + W * (S(A) - S(1)))        ' Solve for B2. 

                ' While B2 looks divergent, the pass skips the error check and only moves the
                ' background.
                If Math.Abs(B2) > 2000 And delH <> 0 Then ' B2 appears to be diverging away from the answer, 

                    ' and if delH=0 then get on with the solution. 

                Else ' <<<<<<<<<<< Calculate B1 and Ka, and get Std Errors. 

                    B1 = (S(1) + B2) * (S(C) + B2) / (S(1) - S(C)) * Math.Log(T(1) / T(C))

                    Ka = T(1) * Math.Exp(B1 / (S(1) + B2))
                    Ps2 = B1 / Math.Log(Ka / T(2)) - B2
                    E1 = Ps2 - S(2)

                    If N = 5 Then
                        Ps4 = B1 / Math.Log(Ka / T(4)) - B2
                        E2 = Ps4 - S(4)
                        H = Math.Sqrt(E1 ^ 2 + E2 ^ 2)
                    Else
                        E2 = 0
                    End If
                    H = Math.Sqrt(E1 ^ 2 + E2 ^ 2)

                    ' Stops when the residual is below 0.4, the step has become negligible or the
                    ' residual has stopped changing. The last background becomes D.
                    If H < 0.4 Or Math.Abs(delH) < 0.00001 Or Math.Abs(H - save) < 0.0001 Then
                        ' Test for end of solution if no offset... 
                        Kd = Wmin
                        Exit Do
                    End If

                    ' After a worse pass, step back and reverse with a smaller step, e.g. save 10
                    ' and H 50 give delH = -delH * 0.2.
                    If H > save Then   ' Adjust delH and Wmin if last try was worse. 
                        Wmin = Wmin - delH
                        If save / H < 0.3 Then delH = -delH * save / H Else delH = -delH / 3
                        Wmin = Wmin - 2 * delH
                    End If

                End If

                save = H

                Wmin = Wmin + delH
                ' The floor keeps the shifted first signal at 2% or more of its raw value.
                If Wmin < -0.98 * U(1) Then Wmin = -0.98 * U(1)

            Loop  ' ::::::::::::::: END OF OUTER do loop :::::::::::::

            ' The larger error by magnitude is made absolute and scaled by 10.
            If Math.Abs(E1) > Math.Abs(E2) Then
                vMaxError = Math.Abs(E1) * 10
            Else
                vMaxError = Math.Abs(E2) * 10
            End If

            vKa = Ka
            vKb = B1
            vKc = B2
            vKd = Kd

            Return N

        End Function

    End Class



End Namespace
