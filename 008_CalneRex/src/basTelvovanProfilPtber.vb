' Computes closed outline polygons for the cross-sections of various profiles, with one ptdef_
' function per shape. Every function takes the same argument list, so callers can choose among
' them uniformly: base point, width W, height H, web thickness S, flange thickness F, left and
' right flange widths FL and FR, a function code, Rad and an X offset VH. Each returns a flat
' Double array x0, y0, x1, y1, … whose last pair repeats the first to close the loop. VH moves the
' base point right, and the i, io, t, to and f shapes also move it left by W/2 unless Func is
' listed in IpLeft, so those shapes are centred on the base point by default.
Imports TELVOVAN_Lib
Imports DORNERIO
Imports gmap

#If True Then
Module basTelvovanProfilPtber
    Dim IpMid() As Integer = {30, 31, 32, 33, 90, 91, 92, 93, 94, 95}
    ''' <summary>
    ''' Func codes for which the centred shapes keep the base point as their left edge. For any
    ''' other code they shift left by W/2, so the base point sits on the vertical centre line.
    ''' Contains is the LINQ extension over the array and needs an exact integer match.
    ''' </summary>
    Dim IpLeft() As Integer = {14, 20, 21, 22, 23, 24, 40, 41, 42, 43, 44, 45, 46, 50, 51}

    '777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777
    '
    '                          hier beginnen die Profilbeschreibungen
    '
    '777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777777
    Public Sub DrawProfileGeometry(ByVal Dwg As String, ByVal Form As String, _
                                   ByVal W As Double, ByVal H As Double, ByVal S As Double, _
                                   ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double)
    End Sub

    ''' <summary>
    ''' Double-T outline: top and bottom flanges of thickness F span the full width W and are joined
    ''' by a web of width S centred at W/2. The vertices run right along the bottom, up the right
    ''' side, back along the top and down the left side, giving 13 pairs (26 values) with the
    ''' closing repeat. Example W=100, H=200, S=10, F=15, base (0,0), Func not in IpLeft: X1=-50,
    ''' web faces at x=-5 and 5, flange inner faces at y=15 and 185.
    ''' </summary>
    Function ptdef_i(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Taktbrett; unterer Flansch breiter als oberer Flansch

        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7(), P8(), P9(), P10(), P11() As Double
        Dim ppol As Double()

        Dim Y1 As Double
        Dim X1 As Double


        ' Offset from the left edge X1 to the web centre line.
        Dim PF = W / 2

        ' BasP is an Object read by index through late binding, so it must hold at least two
        ' elements (x, y). Adding VH moves the whole outline horizontally.
        BasisPunktWkz(0) = BasP(0) + VH

        ' Centring step: outside the IpLeft codes, the base point becomes the middle of the bottom
        ' edge, e.g. base x 0 and W 100 give X1 = -50.
        If Not IpLeft.Contains(Func) Then
            BasisPunktWkz(0) = BasisPunktWkz(0) - W / 2
        End If
        BasisPunktWkz(1) = BasP(1)


        X1 = BasisPunktWkz(0)
        Y1 = BasisPunktWkz(1)

        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F}
        P3 = {X1 + PF + S / 2, Y1 + F}
        P4 = {X1 + PF + S / 2, Y1 + H - F}
        P5 = {X1 + W, Y1 + H - F}

        P6 = {X1 + W, Y1 + H}
        P7 = {X1, Y1 + H}
        P8 = {X1, Y1 + H - F}
        'unterer Flansch weicht ab

        P9 = {X1 + PF - S / 2, Y1 + H - F}
        P10 = {X1 + PF - S / 2, Y1 + F}
        P11 = {X1, Y1 + F}

        ' Starts and ends on the base corner, so drawing consecutive pairs yields a closed
        ' contour.
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
              P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), P8(0), P8(1), _
              P9(0), P9(1), P10(0), P10(1), P11(0), P11(1), BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol

    End Function


    ''' <summary>
    ''' Same double-T as ptdef_i but with sloped flange inner faces. Each flange is F - vatf thick
    ''' at the outer edge and F + vatf where it meets the web. The web stays a constant S wide,
    ''' centred at vatg = W/2.
    ''' </summary>
    Function ptdef_io(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        ' PF is half of one flange overhang (each overhang is (W - S)/2), and the taper vatf is 14
        ' % of it. Example W=100, S=10: PF=22.5 and vatf=3.15, so a flange with F=15 is 11.85
        ' thick at the tip and 18.15 at the web.
        Dim PF As Double = (W - S) / 4
        Dim fact = 0.14
        Dim vatf = PF * fact
        Dim vatg = W / 2


        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7(), P8(), P9(), P10(), P11() As Double
        Dim ppol As Double()


        BasisPunktWkz(0) = BasP(0) + VH
        'left/center locking is relative that's why only width is used
        If Not IpLeft.Contains(Func) Then
            BasisPunktWkz(0) = BasisPunktWkz(0) - W / 2
        End If
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        ' P2 and P11 sit vatf below F at the outer edges while P3 and P10 sit vatf above it at the
        ' web, which produces the slope. The top flange mirrors this about H.
        P2 = {X1 + W, Y1 + F - vatf}
        P3 = {X1 + vatg + S / 2, Y1 + F + vatf}
        P4 = {X1 + vatg + S / 2, Y1 + H - F - vatf}
        P5 = {X1 + W, Y1 + H - F + vatf}
        P6 = {X1 + W, Y1 + H}
        P7 = {X1, Y1 + H}
        P8 = {X1, Y1 + H - F + vatf}
        'unterer Flansch weicht ab

        P9 = {X1 + vatg - S / 2, Y1 + H - F - vatf}
        P10 = {X1 + vatg - S / 2, Y1 + F + vatf}
        P11 = {X1, Y1 + F - vatf}

        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
               P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), P8(0), P8(1), _
               P9(0), P9(1), P10(0), P10(1), P11(0), P11(1), BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function

    ''' <summary>
    ''' Outline of a bottom plate of thickness F across the full width W, with a block from X1 + FL
    ''' to X1 + W - FR rising to height H. Every edge is horizontal or vertical.
    ''' </summary>
    Function ptdef_t(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Trapezprofil. Look-Alike ptdef_t_RH.m


        Dim PF = W / 2


        ' Zero flange widths are filled in before use. Both zero gives FL = FR = (W - S)/2, which
        ' centres a block of width S; W=100, S=20 gives 40 each and a block from 40 to 60. If only
        ' one is zero, it copies the other. The parameters are ByVal, so the caller's values are
        ' untouched.
        If FL = 0 And FR = 0 Then
            FL = (W - S) / 2
            FR = FL
        ElseIf FL = 0 Then
            FL = FR
        ElseIf FR = 0 Then
            FR = FL
        End If


        Dim BasisPunktWkz(1) As Double


        BasisPunktWkz(0) = BasP(0) + VH
        'left/center locking is relative that's why only width is used
        If Not IpLeft.Contains(Func) Then
            BasisPunktWkz(0) = BasisPunktWkz(0) - W / 2
        End If
        BasisPunktWkz(1) = BasP(1)

        'Werte entsprechend tiefenhub verändern
        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)
        Dim P1 = {X1 + W, Y1}
        Dim P2 = {X1 + W, Y1 + F}
        Dim P3 = {X1 + W - FR, Y1 + F}
        Dim P4 = {X1 + W - FR, Y1 + H}
        Dim P5 = {X1 + FL, Y1 + H}
        Dim P6 = {X1 + FL, Y1 + F}
        Dim P7 = {X1, Y1 + F}
        ' Base point, seven vertices and the base point again make 18 values.
        Dim ppol As Double() = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), _
              P2(0), P2(1), P3(0), P3(1), P4(0), P4(1), P5(0), P5(1), _
              P6(0), P6(1), P7(0), P7(1), _
              BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function

    ''' <summary>
    ''' Tapered T: the bottom plate is F - vatf thick at its outer edges and F + vatf at the stem.
    ''' The stem, centred at W/2, narrows from S + 2·vatf at its foot to S - 2·vatf at the top.
    ''' Example W=100, S=10: PF=22.5, vatf=0.9, stem 11.8 wide at the bottom and 8.2 at the top. FL
    ''' and FR play no part, so the stem stays centred.
    ''' </summary>
    Function ptdef_to(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
                     ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Taktbrett; unterer Flansch breiter als oberer Flansch

        Dim PF As Double = (W - S) / 4
        Dim fact = 0.04
        Dim vatf = PF * fact
        Dim vatg = W / 2


        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()


        BasisPunktWkz(0) = BasP(0) + VH
        'left locking is relative that's why only width is used
        If Not IpLeft.Contains(Func) Then
            BasisPunktWkz(0) = BasisPunktWkz(0) - W / 2
        End If
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F - vatf}
        P3 = {X1 + vatg + S / 2 + vatf, Y1 + F + vatf}
        P4 = {X1 + vatg + S / 2 - vatf, Y1 + H}
        P5 = {X1 + vatg - S / 2 + vatf, Y1 + H}
        P6 = {X1 + vatg - S / 2 - vatf, Y1 + F + vatf}
        P7 = {X1, Y1 + F - vatf}

        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
               P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), _
               BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol

    End Function

    ''' <summary>
    ''' Plain rectangle W by H whose lower-left corner is the base point, after any centring shift.
    ''' Four corners plus the closing repeat give 10 values. ptdef_vkt, ptdef_r, ptdef_o and
    ''' ptdef_rnd all return this shape.
    ''' </summary>
    Function ptdef_f(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Flansch; reversibles Profil


        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3() As Double
        Dim ppol As Double()


        BasisPunktWkz(0) = BasP(0) + VH
        'left/center locking is relative that's why only width is used
        If Not IpLeft.Contains(Func) Then
            BasisPunktWkz(0) = BasisPunktWkz(0) - W / 2
        End If
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)

        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + H}
        P3 = {X1, Y1 + H}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), _
                P2(0), P2(1), P3(0), P3(1), BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


    ''' <summary>
    ''' Same outline as ptdef_f, including the IpLeft centring rule.
    ''' </summary>
    Function ptdef_vkt(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        'Verkettungsprofil

        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function

    ''' <summary>
    ''' Returns the ptdef_f rectangle unchanged.
    ''' </summary>
    Function ptdef_r(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Verbreiterung

        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function

    ''' <summary>
    ''' Square fallback: a zero W takes H, otherwise a zero H takes W, so W=0, H=40 yields a 40 by
    ''' 40 rectangle. Both zero still gives a zero-size outline.
    ''' </summary>
    Function ptdef_o(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Führungsring; reversibles Profil; Geometrie als Quadrat


        If W = 0 Then
            W = H
        ElseIf H = 0 Then
            H = W
        End If


        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function

    Function ptdef_rnd(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Maschinenschneideteil mit geschlossener Kontur; reversibles Profil; 
        Dim tval As Double()
        ' Goes through ptdef_o, so it inherits the zero-side square fallback and the ptdef_f
        ' rectangle.
        tval = ptdef_o(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
        Return tval
    End Function

    ''' <summary>
    ''' Angle outline with a vertical leg from X1 + FL to X1 + W over the full height, plus a top
    ''' flange of thickness F reaching left to X1. The polygon starts and closes at (X1 + FL, Y1),
    ''' so the base point is a vertex only when FL is zero. Example W=50, H=80, F=5, FL=10 at base
    ''' (0,0): leg spans x 10..50, flange spans y 75..80 from x 0.
    ''' </summary>
    Function ptdef_lx(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Längswinkel; reversibles Profil; geschlossen
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6() As Double
        Dim ppol As Double()

        ' From here on no IpLeft check is made, so Func does not affect the position of these
        ' shapes.
        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)

        P1 = {X1 + FL, Y1}
        P2 = {X1 + W, Y1}
        P3 = {X1 + W, Y1 + H}
        P4 = {X1, Y1 + H}
        P5 = {X1, Y1 + H - F}
        P6 = {X1 + FL, Y1 + H - F}
        'STep 0
        ppol = {P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
       P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P1(0), P1(1)}

        Return ppol
    End Function

    ''' <summary>
    ''' Angle with a leg from X1 to X1 + W - FR over the full height and a foot of thickness F
    ''' extending right to X1 + W along the bottom. The base point is the lower-left vertex.
    ''' </summary>
    Function ptdef_l(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Längswinkel; geschlossen


        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5() As Double
        Dim ppol As Double()


        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F}
        P3 = {X1 + W - FR, Y1 + F}
        P4 = {X1 + W - FR, Y1 + H}
        P5 = {X1, Y1 + H}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), _
         P2(0), P2(1), P3(0), P3(1), P4(0), P4(1), P5(0), P5(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


    ''' <summary>
    ''' Mirror of ptdef_l about the horizontal. The leg is the same, from X1 to X1 + W - FR, but the
    ''' flange of thickness F sits at the top, from H - F to H, and reaches right to X1 + W.
    ''' </summary>
    Function ptdef_lv(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Längswinkel; geschlossen

        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)

        P1 = {X1 + W - FR, Y1}
        P2 = {X1 + W - FR, Y1 + H - F}
        P3 = {X1 + W, Y1 + H - F}
        P4 = {X1 + W, Y1 + H}
        P5 = {X1, Y1 + H}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), _
         P2(0), P2(1), P3(0), P3(1), P4(0), P4(1), P5(0), P5(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


    ''' <summary>
    ''' Hexagon centred horizontally on X1 with its bottom flat on Y1. H sets the height
    ''' independently of W, and the vertex list starts at P1 rather than the base point.
    ''' </summary>
    Function ptdef_6k(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      6kant
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)

        ' yval is W divided by a fixed constant. The top and bottom flats span 2·yval and the side
        ' corners lie 2·yval either side of X1, so the overall width is 4·yval. Example W=34.641
        ' gives yval≈10: flats from X1-10 to X1+10 and corners at X1±20 at height H/2.
        Dim yval = W / 3.46410162
        P1 = {X1 + yval, Y1}
        P2 = {X1 + yval * 2, Y1 + H / 2}
        P3 = {X1 + yval, Y1 + H}
        P4 = {X1 - yval, Y1 + H}
        P5 = {X1 - 2 * yval, Y1 + H / 2}
        P6 = {X1 - yval, Y1}
        'STep 0
        ppol = {P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), P4(0), P4(1), _
         P5(0), P5(1), P6(0), P6(1), P1(0), P1(1)}


        Return ppol

    End Function
    ''' <summary>
    ''' Outline of a bottom flange of thickness F out to X1 + W and a strip of width S rising from
    ''' X1 to full height H. P4 and P5 are the same point, so that edge has zero length. The top
    ''' edge runs from X1 to X1 + S.
    ''' </summary>
    Function ptdef_u(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      U?rmig
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F}
        P3 = {X1 + S, Y1 + F}
        P4 = {X1 + S, Y1 + H - F}
        P5 = {X1 + S, Y1 + H - F}
        P6 = {X1 + S, Y1 + H}
        P7 = {X1, Y1 + H}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), _
         P2(0), P2(1), P3(0), P3(1), P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


    ''' <summary>
    ''' Tapered form of ptdef_u: the bottom flange is F - vatf thick at its tip and F + vatf where
    ''' it meets the S-wide strip. P4 and P5 both lie on x = X1 + S, so the strip's right face runs
    ''' straight up to H.
    ''' </summary>
    Function ptdef_uo(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      U?rmig

        Dim PF As Double = (W - S) / 2
        Dim fact As Double = 0.08
        ' fact drops from 8 % to 5 % only for heights strictly above 300. With W=100 and S=10, PF
        ' is 45, so vatf is 3.6 for H=300 and 2.25 for H=301.
        If H > 300 Then
            fact = 0.05
        End If

        Dim vatf = PF * fact

        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()


        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F - vatf}
        P3 = {X1 + S, Y1 + F + vatf}
        P4 = {X1 + S, Y1 + H - F - vatf}
        P5 = {X1 + S, Y1 + H - F + vatf}
        P6 = {X1 + S, Y1 + H}
        P7 = {X1, Y1 + H}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
         P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function

    ''' <summary>
    ''' Z outline that extends left of the base point. It has a bottom flange from X1 to X1 + W -
    ''' FL, a web from X1 to X1 + W - FL - FR, and a top flange reaching left to X1 - FL, each
    ''' flange F thick. Example W=100, FL=30, FR=40: bottom flange 0..70, web 0..30, top flange
    ''' -30..30.
    ''' </summary>
    Function ptdef_z(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Zetaprofil
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W - FL, Y1}
        P2 = {X1 + W - FL, Y1 + F}
        P3 = {X1 + W - FL - FR, Y1 + F}
        P4 = {X1 + W - FL - FR, Y1 + H}
        P5 = {X1 - FL, Y1 + H}
        P6 = {X1 - FL, Y1 + H - F}
        P7 = {X1, Y1 + H - F}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
         P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function
    ''' <summary>
    ''' Z outline kept right of the base point. A bottom flange runs from X1 to X1 + W - FR, the web
    ''' from X1 + FL to X1 + W - FR, and a top flange from X1 + FL to X1 + W, both flanges F thick.
    ''' </summary>
    Function ptdef_zh(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
         ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Zetaprofil
        '      Bierkistenhalter
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W - FR, Y1}
        P2 = {X1 + W - FR, Y1 + H - F}
        P3 = {X1 + W, Y1 + H - F}
        P4 = {X1 + W, Y1 + H}
        P5 = {X1 + FL, Y1 + H}
        P6 = {X1 + FL, Y1 + F}
        P7 = {X1, Y1 + F}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
         P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


    ''' <summary>
    ''' Outline open on the left: a bottom plate across the full width W and a top plate from X1 to
    ''' X1 + W - FR, both F thick, joined by a web from X1 + FL to X1 + W - FR. The ten points close
    ''' back on the base corner.
    ''' </summary>
    Function ptdef_hs(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
          ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        Dim PF = W / 2
        ' Defaulting is one-sided here: a zero FL copies FR, otherwise a zero FR copies FL. When
        ' both are zero they stay zero, unlike in ptdef_t.
        If FL = 0 Then
            FL = FR
        ElseIf FR = 0 Then
            FR = FL
        End If

        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7(), P8(), P9() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)


        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + F}
        P3 = {X1 + W - FR, Y1 + F}
        P4 = {X1 + W - FR, Y1 + H}
        P5 = {X1, Y1 + H}
        P6 = {X1, Y1 + H - F}
        P7 = {X1 + FL, Y1 + H - F}
        P8 = {X1 + FL, Y1 + F}
        P9 = {X1, Y1 + F}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
       P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), P8(0), P8(1), P9(0), P9(1), _
       BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function
    ''' <summary>
    ''' Outline open on the left: the body is solid from X1 + FL to X1 + W over the full height,
    ''' with top and bottom lips F thick reaching back to X1. This leaves a slot FL deep between Y1
    ''' + F and Y1 + H - F.
    ''' </summary>
    Function ptdef_us(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double, ByVal FL As Double, ByVal FR As Double, _
    ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        '      Kranbahnschutz
        Dim BasisPunktWkz(1) As Double
        Dim P1(), P2(), P3(), P4(), P5(), P6(), P7() As Double
        Dim ppol As Double()

        BasisPunktWkz(0) = BasP(0) + VH
        BasisPunktWkz(1) = BasP(1)

        Dim X1 As Double = BasisPunktWkz(0)
        Dim Y1 As Double = BasisPunktWkz(1)

        P1 = {X1 + W, Y1}
        P2 = {X1 + W, Y1 + H}
        P3 = {X1, Y1 + H}
        P4 = {X1, Y1 + H - F}
        P5 = {X1 + FL, Y1 + H - F}
        P6 = {X1 + FL, Y1 + F}
        P7 = {X1, Y1 + F}
        'STep 0
        ppol = {BasisPunktWkz(0), BasisPunktWkz(1), P1(0), P1(1), P2(0), P2(1), P3(0), P3(1), _
         P4(0), P4(1), P5(0), P5(1), P6(0), P6(1), P7(0), P7(1), _
         BasisPunktWkz(0), BasisPunktWkz(1)}

        Return ppol
    End Function


End Module
#End If
