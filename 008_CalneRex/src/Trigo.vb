Module Trigo

    Public Const cstPi As Double = 3.141592653589793
    Public Const cstE As Double = 2.71828182845905

    '******************************************************************************
    'Conversions de base
    '******************************************************************************

    ' Conversion de degrés en radians
    ' IN : Degrés
    ' OUT: Radians
    Public Function DegToRad(ByVal dblDeg)
        DegToRad = (cstPi * dblDeg) / 180
    End Function

    ' Conversion de radians en degrés
    ' IN : Radians
    ' OUT: Degrés
    Public Function RadToDeg(ByVal dblRad)
        RadToDeg = (180 * dblRad) / cstPi
    End Function


    '******************************************************************************
    'Trigonométrie directe
    '******************************************************************************

    ' Arc cosinus
    ' IN : Valeur comprise entre -1 et 1
    ' OUT: Radians
    Public Function Acs(ByVal dblX As Double)
        ' The atan formula divides by x, so 0 is answered directly with pi/2. Negative inputs add
        ' pi to stay in [0, pi]: for x = -1, atan(-0) + pi = pi. For x = 0.5, atan(1.732) = pi/3.
        ' When |x| > 1, Sqrt returns NaN.
        If dblX = 0 Then
            Acs = cstPi / 2
        ElseIf dblX < 0 Then
            Acs = Math.Atan(Math.Sqrt(1 - dblX * dblX) / dblX) + cstPi
        Else
            Acs = Math.Atan(Math.Sqrt(1 - dblX * dblX) / dblX)
        End If
    End Function

    ' Arc cotangente
    ' IN : Valeur numérique quelconque
    ' OUT: Radians
    Public Function Act(ByVal dblX As Double)
        ' Negative inputs give results in (-pi/2, 0), not (pi/2, pi).
        If dblX = 0 Then
            Act = cstPi / 2
        Else
            Act = Math.Atan(1 / dblX)
        End If
    End Function

    ' Arc sinus
    ' IN : Valeur comprise entre -1 et 1
    ' OUT: Radians
    Public Function Asn(ByVal dblX As Double)
        ' |x| = 1 is handled separately because the denominator Sqrt(1 - x*x) would be 0.
        If Math.Abs(dblX) = 1 Then
            Asn = Math.Sign(dblX) * cstPi / 2
        Else
            Asn = Math.Atan(dblX / Math.Sqrt(1 - dblX * dblX))
        End If
    End Function

    ' Cosinus hyperbolique
    ' IN : Valeur numérique quelconque
    ' OUT: Valeur numérique >= 1
    Public Function Cosh(ByVal dblX As Double)
        ' cstE is used here rather than Math.E. For |x| above about 709, cstE ^ x overflows to
        ' Infinity.
        Cosh = (cstE ^ dblX + cstE ^ -dblX) / 2
    End Function

    ' Cotangente
    ' IN : Radians
    ' OUT: Valeur numérique quelconque
    Public Function Cot(ByVal dblRad As Double)
        Cot = 1 / Math.Tan(dblRad)
    End Function

    ' Cotangente hyperbolique
    ' IN : Valeur numérique non nulle
    ' OUT: Valeur numérique non comprise entre -1 et 1
    Public Function Coth(ByVal dblX As Double)
        ' x = 0 makes Sinh 0, so the Double division returns Infinity rather than throwing.
        Coth = Cosh(dblX) / Sinh(dblX)
    End Function

    ' Sinus hyperbolique
    ' IN : Valeur numérique quelconque
    ' OUT: Valeur numérique quelconque
    Public Function Sinh(ByVal dblX As Double)
        Sinh = (cstE ^ dblX - cstE ^ -dblX) / 2
    End Function

    ' Tangente hyperbolique
    ' IN : Valeur numérique quelconque
    ' OUT: Valeur comprise entre -1 et 1
    Public Function Tanh(ByVal dblX As Double)
        Tanh = Math.Tanh(dblX)
    End Function


    '******************************************************************************
    'Trigonométrie réciproque
    '******************************************************************************

    ' Argument cotangente hyperbolique
    ' IN : Valeur numérique non comprise entre -1 et 1
    ' OUT: Valeur numérique quelconque
    Public Function ArCoth(ByVal dblX As Double)
        ' For |x| <= 1, the log argument is zero or negative, giving Infinity or NaN.
        ArCoth = 0.5 * Math.Log((dblX + 1) / (dblX - 1))
    End Function


    '******************************************************************************
    'Trigonométrie hyperbolique
    '******************************************************************************

    ' Argument cosinus hyperbolique
    ' IN : Valeur numérique >= 1
    ' OUT: Valeur numérique >= 0
    Public Function ArCosh(ByVal dblX As Double)
        ArCosh = Math.Log(dblX + Math.Sqrt(dblX * dblX - 1))
    End Function

    ' Argument sinus hyperbolique
    ' IN : Valeur numérique quelconque
    ' OUT: Valeur numérique quelconque
    Public Function ArSinh(ByVal dblX As Double)
        ArSinh = Math.Log(dblX + Math.Sqrt(dblX * dblX + 1))
    End Function

    ' Argumant tangente hyperbolique
    ' IN : Valeur numérique comprise entre -1 et 1
    ' OUT: Valeur numérique quelconque
    Public Function ArTanh(ByVal dblX As Double)
        ArTanh = 0.5 * Math.Log((1 + dblX) / (1 - dblX))
    End Function


    '******************************************************************************
    'Formules de transformation de coordonnées
    '******************************************************************************

    ' Changement de la position X en fonction de la transformation rotation/translation
    ' X [IN]     : Position X initiale
    ' Y [IN]     : Position Y initiale
    ' AngRad [IN]: Angle de rotation en radians - sens trigonométrique
    ' OUT        : Nouvelle coordonnée X'
    Public Function GetNewX(ByVal X As Double, ByVal Y As Double, ByVal AngRad As Double)
        Dim Ang1 As Double, Ang2 As Double, R As Double

        ' Rotates the point about the origin. Asin only covers [-pi/2, pi/2], so for X < 0 the
        ' angle is mirrored to pi - Ang1 to recover the polar angle. For example, (1, 0) rotated
        ' by pi/2 gives X' ≈ 0 and Y' = 1. At (0, 0), the angle is taken as 0, and the result is 0.
        R = Math.Sqrt(X ^ 2 + Y ^ 2)

        Ang1 = If(R = 0, 0, Math.Asin(Y / R))

        Ang2 = Math.Atan(Y / X)

        If X < 0 Then
            Ang1 = cstPi - Ang1
        End If

        GetNewX = R * Math.Cos(AngRad + Ang1)

    End Function

    ' Changement de la position Y en fonction de la transformation rotation/translation
    ' X [IN]     : Position X initiale
    ' Y [IN]     : Position Y initiale
    ' AngRad [IN]: Angle de rotation en radians - sens trigonométrique
    ' OUT        : Nouvelle coordonnée Y'
    Public Function GetNewY(ByVal X As Double, ByVal Y As Double, ByVal AngRad As Double)
        Dim Ang1 As Double, Ang2 As Double, R As Double

        R = Math.Sqrt(X ^ 2 + Y ^ 2)

        Ang1 = If(R = 0, 0, Math.Asin(Y / R))

        Ang2 = Math.Atan(Y / X)

        If X < 0 Then
            Ang1 = cstPi - Ang1
        End If

        GetNewY = R * Math.Sin(AngRad + Ang1)

    End Function

End Module
