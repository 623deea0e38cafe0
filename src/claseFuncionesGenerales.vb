' Holds two helpers: one writes a monetary amount out in Spanish words for pesos or dollars, the
' other rounds a Decimal to a few places. For the first, the caller sets Clase_DblImporte and
' Clase_StrMoneda, calls Clase_ConvierteImporteAtexto, and reads Clase_StrImporte. The private
' routines pass their work through shared fields. Each caller loads StrEntero and IntLongitud
' before calling Define_texto, which leaves a digit group's words in StrNum10_15. BolBanPesos2
' keeps the currency word off every group except the last, and BolBanMiles is cleared when a group
' is all zeros.
Imports System
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Security.Cryptography

Public Class claseImporteAtexto
    Public Clase_StrImporte As String
    Public Clase_DblImporte As Double
    Public Clase_StrMoneda As String
    Private StrEntero As String
    Private DblEntero As Double
    Private StrDecimal As String
    Private DblDecimal As Double
    Private BolBanPesos As Boolean
    Private BolBanPesos2 As Boolean
    Private IntLongEntero As Integer
    Private IntLongitud As Integer
    Private IntPosicion1 As Integer
    Private IntPosicion2 As Integer
    Private IntPosicion3 As Integer
    Private StrNum10_15 As String
    Private StrDecimal_100 As String
    Private StrCantidad As String
    Private BolBanMiles As Boolean
    Private StrMonedaSing As String
    Private StrMonedaPlur As String
    Private IntMensaje As Integer

    ''' <summary>
    ''' Word tables indexed directly by digit value, so index 0 is never filled; Str1_15 runs to 15
    ''' because DIEZ to QUINCE have their own words.
    ''' </summary>
    Private Str1_15(15) As String
    Private Str10_90(9) As String
    Private Str100_900(9) As String

    ''' <summary>
    ''' Carga_textos and Texto_moneda must run first because every later step reads the tables and
    ''' currency words they fill.
    ''' </summary>
    Public Sub Clase_ConvierteImporteAtexto()
        Carga_textos()
        Texto_moneda()
        DblEntero = Int(Clase_DblImporte)
        ' Str puts a leading space before a non-negative number, and Mid from 2 drops it; 1234.5
        ' gives StrEntero "1234" with length 4.
        StrEntero = Mid(Str(DblEntero), 2)
        IntLongEntero = Len(StrEntero)
        DblDecimal = Clase_DblImporte - DblEntero
        ' Adding half a cent before truncating rounds the cents: 3.456 gives Int(45.6 + 0.5) = 46.
        DblDecimal = Int(100 * (Clase_DblImporte - DblEntero + 0.005))
        ' Cents that round up to 100 carry into the whole part, so 999.999 reads "UN MIL PESOS 00/100".
        If DblDecimal = 100 Then
            DblDecimal = 0
            DblEntero = DblEntero + 1
            StrEntero = Mid(Str(DblEntero), 2)
            IntLongEntero = Len(StrEntero)
        End If
        StrDecimal = Mid(Str(DblDecimal), 2)
        If Len(StrDecimal) = 1 Then StrDecimal = "0" & StrDecimal
        If Val(StrDecimal) = 0 Then StrDecimal = "00"
        ' StrCantidad has only whole digits before the dot, so the later Mid calls can slice digit
        ' groups by position from its left.
        StrCantidad = StrEntero & "." & StrDecimal
        StrDecimal_100 = StrDecimal & "/100 "
        If Clase_StrMoneda = "P" Then
            StrDecimal_100 = StrDecimal_100 & "M.N."
        Else
            StrDecimal_100 = StrDecimal_100 & "USD"
        End If

        ' Ten or more whole digits take no conversion branch; only IntMensaje is set before the
        ' parentheses are added.
        If IntLongEntero > 9 Then
            IntMensaje = 1
            ExhibeMensaje()
        ElseIf IntLongEntero > 3 Then
            If IntLongEntero > 6 Then
                ' The leading one to three digits are the millions, e.g. 12345678 gives "12".
                ' BolBanPesos2 keeps the currency word off this group.
                StrEntero = Mid(StrCantidad, 1, IntLongEntero - 6)
                BolBanPesos = True
                BolBanPesos2 = True
                IntLongitud = IntLongEntero - 6
                Define_texto()
                If IntLongitud <> 1 Then
                    Clase_StrImporte = StrNum10_15 & "MILLONES "
                    Texto_millones()
                Else
                    ' MILLON is singular only when the millions group is the single digit 1.
                    If IntPosicion1 = 1 Then
                        Clase_StrImporte = StrNum10_15 & "MILLON "
                        Texto_millones()
                    Else
                        Clase_StrImporte = StrNum10_15 & "MILLONES "
                        Texto_millones()
                    End If
                End If
            Else
                Texto_1000_999999()
            End If
        Else
            ' Below 1000 the one group is also the last, so BolBanPesos2 False lets the currency
            ' word be appended.
            BolBanPesos = False
            BolBanPesos2 = False
            IntLongitud = IntLongEntero
            Define_texto()
            Clase_StrImporte = StrNum10_15 & StrDecimal_100
        End If
        Clase_StrImporte = "(" & Clase_StrImporte & ")"
    End Sub

    ''' <summary>
    ''' Splits IntLongitud digits of StrEntero into IntPosicion3, 2 and 1 (hundreds, tens, units)
    ''' and builds the group's words in StrNum10_15.
    ''' </summary>
    Private Sub Define_texto()
        Select Case IntLongitud
            Case 1
                IntPosicion1 = Val(StrEntero)
                If IntPosicion1 = 0 Then
                    StrNum10_15 = "CERO "
                    Texto_pesos()
                ElseIf IntPosicion1 = 1 Then
                    StrNum10_15 = "UN "
                    Texto_peso()
                Else
                    StrNum10_15 = Str1_15(IntPosicion1)
                    Texto_pesos()
                End If
            Case 2
                IntPosicion2 = Val(Mid(StrEntero, 1, 1))
                IntPosicion1 = Val(Mid(StrEntero, 2, 1))
                Texto_0_9()
            Case 3
                IntPosicion3 = Val(Mid(StrEntero, 1, 1))
                IntPosicion2 = Val(Mid(StrEntero, 2, 1))
                IntPosicion1 = Val(Mid(StrEntero, 3, 1))

                ' The hundreds branches differ only in how exactly 100 reads: "CIEN" rather than
                ' "CIENTO". For example, 245 gives "DOSCIENTOS CUARENTA Y CINCO ".
                If IntPosicion3 > 0 Then
                    If IntPosicion3 > 1 Then
                        If IntPosicion2 > 1 Then
                            Texto_y_un()
                            StrNum10_15 = Str100_900(IntPosicion3) & StrNum10_15
                            Texto_pesos()
                        Else
                            If IntPosicion2 <> 0 Then
                                Texto_10_19()
                                StrNum10_15 = Str100_900(IntPosicion3) & StrNum10_15
                                Texto_pesos()
                            Else
                                If IntPosicion1 = 0 Then
                                    StrNum10_15 = Str100_900(IntPosicion3)
                                    Texto_pesos()
                                ElseIf IntPosicion1 = 1 Then
                                    StrNum10_15 = Str100_900(IntPosicion3) & "UN "
                                    Texto_pesos()
                                Else
                                    StrNum10_15 = Str100_900(IntPosicion3) & Str1_15(IntPosicion1)
                                    Texto_pesos()
                                End If
                            End If
                        End If
                    Else
                        If IntPosicion2 > 1 Then
                            Texto_y_un()
                            StrNum10_15 = Str100_900(IntPosicion3) & StrNum10_15
                            Texto_pesos()
                        Else
                            If IntPosicion2 <> 0 Then
                                Texto_10_19()
                                StrNum10_15 = Str100_900(IntPosicion3) & StrNum10_15
                                Texto_pesos()
                            Else
                                If IntPosicion1 = 0 Then
                                    StrNum10_15 = "CIEN "
                                    Texto_pesos()
                                ElseIf IntPosicion1 = 1 Then
                                    StrNum10_15 = Str100_900(IntPosicion3) & "UN "
                                    Texto_pesos()
                                Else
                                    StrNum10_15 = Str100_900(IntPosicion3) & Str1_15(IntPosicion1)
                                    Texto_pesos()
                                End If
                            End If
                        End If
                    End If
                Else
                    ' A zero hundreds digit, as in "005" or "000", falls back to the two-digit
                    ' rules.
                    Texto_0_9()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' For 1001, the "1" group gives "UN MIL ". The "001" group reaches Texto_0_9 while BolBanPesos
    ''' is still True, so the result is "UN MIL UN PESOS 00/100 M.N.".
    ''' </summary>
    Private Sub Texto_1000_999999()
        StrEntero = Mid(StrCantidad, 1, IntLongEntero - 3)
        BolBanPesos = True
        BolBanPesos2 = True
        IntLongitud = IntLongEntero - 3
        Define_texto()
        Clase_StrImporte = StrNum10_15 & "MIL "
        ' Start IntLongEntero-2 picks the last three whole digits; for "25000.00" that is "000".
        StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
        BolBanPesos2 = False
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte & StrNum10_15 & StrDecimal_100
        Else
            ' An all-zero last group cleared BolBanMiles, so only the currency word follows: 25000
            ' reads "VEINTE Y CINCO MIL PESOS 00/100 M.N.".
            Clase_StrImporte = Clase_StrImporte & StrMonedaPlur & StrDecimal_100
        End If
    End Sub

    ''' <summary>
    ''' Reads the thousands group, the three digits just after the millions. When it is zero, "MIL"
    ''' is left out and only the units group is added.
    ''' </summary>
    Private Sub Texto_millones()
        StrEntero = Mid(StrCantidad, IntLongEntero - 5, 3)
        BolBanPesos2 = True
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte & StrNum10_15 & "MIL "
            Texto_Millones2()
        Else
            StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
            BolBanPesos2 = False
            BolBanMiles = True
            IntLongitud = 3
            Define_texto()
            If BolBanMiles = False Then
                ' Both lower groups are zero here. For example, 2000000 gives "DOS MILLONES DE
                ' PESOS 00/100 M.N.", or "DOS MILLONES DE DOLARES 00/100 USD" in dollars.
                Clase_StrImporte = Clase_StrImporte & "DE " & StrMonedaPlur & StrDecimal_100
            Else
                Texto_Millones2()
            End If
        End If
    End Sub

    Private Sub Texto_Millones2()
        StrEntero = Mid(StrCantidad, IntLongEntero - 2, 3)
        BolBanPesos2 = False
        BolBanMiles = True
        IntLongitud = 3
        Define_texto()
        If BolBanMiles = True Then
            Clase_StrImporte = Clase_StrImporte & StrNum10_15 & StrDecimal_100
        Else
            Clase_StrImporte = Clase_StrImporte & StrMonedaPlur & StrDecimal_100
        End If
    End Sub

    ''' <summary>
    ''' Handles 20 to 99 with Texto_y_un, 10 to 19 with Texto_10_19 and 0 to 9 directly. A zero
    ''' value clears BolBanMiles so callers can drop the group.
    ''' </summary>
    Private Sub Texto_0_9()
        If IntPosicion2 > 1 Then
            Texto_y_un()
            Texto_pesos()
        Else
            If IntPosicion2 <> 0 Then
                Texto_10_19()
                Texto_pesos()
            Else
                If IntPosicion1 = 0 Then
                    StrNum10_15 = "CERO "
                    BolBanMiles = False
                    Texto_pesos()
                ElseIf IntPosicion1 = 1 Then
                    StrNum10_15 = "UN "
                    If BolBanPesos = False Then
                        Texto_peso()
                    Else
                        Texto_pesos()
                    End If
                Else
                    StrNum10_15 = Str1_15(IntPosicion1)
                    Texto_pesos()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only 10 to 15 have single words; 16 to 19 are built as "DIEZ Y SEIS" and so on.
    ''' </summary>
    Private Sub Texto_10_19()
        Select Case IntPosicion1
            Case 0
                StrNum10_15 = Str1_15(10)
            Case 1
                StrNum10_15 = Str1_15(11)
            Case 2
                StrNum10_15 = Str1_15(12)
            Case 3
                StrNum10_15 = Str1_15(13)
            Case 4
                StrNum10_15 = Str1_15(14)
            Case 5
                StrNum10_15 = Str1_15(15)
            Case Else
                StrNum10_15 = Str1_15(10) & "Y " & Str1_15(IntPosicion1)
        End Select
    End Sub

    ''' <summary>
    ''' For example, 31 gives "TREINTA Y UN " and 40 gives "CUARENTA ".
    ''' </summary>
    Private Sub Texto_y_un()
        If IntPosicion1 = 0 Then
            StrNum10_15 = Str10_90(IntPosicion2)
        Else
            If IntPosicion1 = 1 Then
                StrNum10_15 = Str10_90(IntPosicion2) & "Y UN "
            Else
                StrNum10_15 = Str10_90(IntPosicion2) & "Y " & Str1_15(IntPosicion1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the plural currency word only for the group that ends the amount, i.e. when
    ''' BolBanPesos2 is False.
    ''' </summary>
    Private Sub Texto_pesos()
        If BolBanPesos2 = False Then
            StrNum10_15 = StrNum10_15 & StrMonedaPlur
        End If
    End Sub

    Private Sub Texto_peso()
        If BolBanPesos2 = False Then
            StrNum10_15 = StrNum10_15 & StrMonedaSing
        End If
    End Sub

    Private Sub Carga_textos()
        Str1_15(1) = "UNO "
        Str1_15(2) = "DOS "
        Str1_15(3) = "TRES "
        Str1_15(4) = "CUATRO "
        Str1_15(5) = "CINCO "
        Str1_15(6) = "SEIS "
        Str1_15(7) = "SIETE "
        Str1_15(8) = "OCHO "
        Str1_15(9) = "NUEVE "
        Str1_15(10) = "DIEZ "
        Str1_15(11) = "ONCE "
        Str1_15(12) = "DOCE "
        Str1_15(13) = "TRECE "
        Str1_15(14) = "CATORCE "
        Str1_15(15) = "QUINCE "
        Str10_90(1) = "DIEZ "
        Str10_90(2) = "VEINTE "
        Str10_90(3) = "TREINTA "
        Str10_90(4) = "CUARENTA "
        Str10_90(5) = "CINCUENTA "
        Str10_90(6) = "SESENTA "
        Str10_90(7) = "SETENTA "
        Str10_90(8) = "OCHENTA "
        Str10_90(9) = "NOVENTA "
        Str100_900(1) = "CIENTO "
        Str100_900(2) = "DOSCIENTOS "
        Str100_900(3) = "TRESCIENTOS "
        Str100_900(4) = "CUATROCIENTOS "
        Str100_900(5) = "QUINIENTOS "
        Str100_900(6) = "SEISCIENTOS "
        Str100_900(7) = "SETECIENTOS "
        Str100_900(8) = "OCHOCIENTOS "
        Str100_900(9) = "NOVECIENTOS "
    End Sub

    Private Sub Texto_moneda()
        If Clase_StrMoneda = "P" Then
            StrMonedaSing = "PESO "
            StrMonedaPlur = "PESOS "
        Else
            StrMonedaSing = "DOLAR "
            StrMonedaPlur = "DOLARES "
        End If
    End Sub

    Private Sub ExhibeMensaje()
        Select Case IntMensaje
            Case 1
        End Select
    End Sub

End Class

''' <summary>
''' Redondeo rounds half up. Fix separates the whole part, and the fraction is scaled, increased by
''' 0.5 and truncated. For example, 2.345 with 2 places gives 2 + 35/100 = 2.35. A Decimales outside
''' 0 to 4 returns the value unchanged.
''' </summary>
Public Class claseRedondeo

    ''' <summary>
    ''' Working values kept on the instance between the two steps of one call.
    ''' </summary>
    Dim intR As Integer
    Dim decR As Decimal

    Function Redondeo(ByVal Valor As Decimal, ByRef Decimales As Integer)

        intR = Fix(Valor)
        decR = Int((Valor - intR) * (10 ^ Decimales) + 0.5)

        Select Case Decimales
            Case 0
                Valor = intR + (decR / 1)
            Case 1
                Valor = intR + (decR / 10)
            Case 2
                Valor = intR + (decR / 100)
            Case 3
                Valor = intR + (decR / 1000)
            Case 4
                Valor = intR + (decR / 10000)
        End Select

        Redondeo = Valor
    End Function

End Class
