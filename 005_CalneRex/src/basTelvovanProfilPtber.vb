' Builds closed cross-section outlines (I, T, U, L, Z, hexagon, rectangle and similar shapes) as
' flat x,y coordinate lists and draws them in a ZwCAD document. DrawProfileGeometry uppercases a
' shape code, sends it to one ptdef_ generator, and passes the resulting list to basCADComDotNET,
' then adds a point at the origin. Every generator takes the same parameter list: anchor, width W,
' height H, web S, flange F, legs FL/FR, placement code Func, Rad and x offset VH. Each generator
' reads only the parameters its shape uses. Each returns pairs laid out x0,y0,x1,y1,… and repeats
' the first vertex at the end. Several generators center the outline on the anchor unless Func
' appears in IpLeft, and several simply delegate to another generator.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Geometry

Module basTelvovanProfilPtber

    ''' <summary>
    ''' Entry point. Draws only when Form is a known code and the file at path Dwg exists. Otherwise
    ''' it returns without touching the drawing. The profile is always built around the origin, so
    ''' the outline and the added point share the same coordinates.
    ''' </summary>
    Public Sub DrawProfileGeometry(ByVal Dwg As String, ByVal Form As String, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                   ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double)

        Dim BasPt As Point3d
        Dim DocMgr As DocumentCollection
        Dim Doc As Document
        Dim BasP() As Double
        Dim Pts() As Double
        Dim ProfType As String

        ' The anchor is fixed at (0,0). The same array feeds the generators, and its Point3d copy
        ' marks the anchor in the drawing.
        BasP = New Double() {0, 0}
        BasPt = basCADComDotNET.ConvertDoubleToPoint3D(BasP)
        Pts = Nothing

        ' Uppercasing makes the code case-insensitive, so "io" and "IO" select the same generator.
        ProfType = Form.ToUpper()
        Select Case ProfType
            Case "I"
                Pts = ptdef_i(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "IO"
                Pts = ptdef_io(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "T"
                Pts = ptdef_t(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "TO"
                Pts = ptdef_to(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "F"
                Pts = ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "VKT"
                Pts = ptdef_vkt(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "R"
                Pts = ptdef_r(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "O"
                Pts = ptdef_o(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "RND"
                Pts = ptdef_rnd(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "L"
                Pts = ptdef_l(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "LO"
                ' LO and LR share the plain angle outline with L. In the same way, SKT reuses the
                ' hexagon, UR reuses the U outline, H and HR reuse the T outline, and C, OF, FK
                ' reuse the rectangle.
                Pts = ptdef_l(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "LR"
                Pts = ptdef_l(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "LX"
                Pts = ptdef_lx(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "LV"
                Pts = ptdef_lv(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "6K"
                Pts = ptdef_6k(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "SKT"
                Pts = ptdef_6k(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "U"
                Pts = ptdef_u(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "UR"
                Pts = ptdef_u(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "UO"
                Pts = ptdef_uo(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "Z"
                Pts = ptdef_z(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "ZH"
                Pts = ptdef_zh(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "HS"
                Pts = ptdef_hs(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "US"
                Pts = ptdef_us(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "C"
                Pts = ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "H"
                Pts = ptdef_t(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "HR"
                Pts = ptdef_t(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "OF"
                Pts = ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            Case "FK"
                Pts = ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
            ' An unrecognised code ends the call with Pts still Nothing, so nothing reaches the
            ' drawing helpers.
            Case Else
                Exit Sub
        End Select

        DocMgr = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager
        Doc = Nothing

        ' Drawing depends on the path in Dwg existing on disk. The file's content is not read
        ' here.
        If System.IO.File.Exists(Dwg) Then
            ' Pts already ends with its first vertex repeated, so the outline returns to its
            ' start. Both calls receive the name TELVOVAN_DEF.
            basCADComDotNET.DrawLWPolyline(Pts, True, "TELVOVAN_DEF")
            basCADComDotNET.AddPoint(BasPt, "TELVOVAN_DEF")
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' I-section: two flanges of thickness F and full width W, joined by a centered web of
    ''' thickness S, as 12 corners. Example: W=100, H=200, S=6, F=10, VH=0, Func not in IpLeft gives
    ''' P1=(-50,0), p4=(3,10), p5=(3,190), p10=(-3,190), p12=(-50,10).
    ''' </summary>
    Public Function ptdef_i(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                      ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim mittex As Double
        ' mittex is the web centerline measured from the left edge P1, not from the anchor.
        mittex = W / 2

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        ' For Func codes outside IpLeft, the left edge moves back by W/2 so the outline is
        ' centered on anchor+VH. Codes in IpLeft keep the left edge at anchor+VH.
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1) + F

        Dim p4(1) As Double
        p4(0) = P1(0) + mittex + S / 2
        p4(1) = P1(1) + F

        Dim p5(1) As Double
        p5(0) = P1(0) + mittex + S / 2
        p5(1) = P1(1) + H - F

        Dim p6(1) As Double
        p6(0) = P1(0) + W
        p6(1) = P1(1) + H - F

        Dim p7(1) As Double
        p7(0) = P1(0) + W
        p7(1) = P1(1) + H

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + H

        Dim p9(1) As Double
        p9(0) = P1(0)
        p9(1) = P1(1) + H - F

        Dim p10(1) As Double
        p10(0) = P1(0) + mittex - S / 2
        p10(1) = P1(1) + H - F

        Dim p11(1) As Double
        p11(0) = P1(0) + mittex - S / 2
        p11(1) = P1(1) + F

        Dim p12(1) As Double
        p12(0) = P1(0)
        p12(1) = P1(1) + F

        ' Upper bound 25 gives 26 doubles, which hold 12 corners plus the repeated first corner.
        Dim Pts(1 * 2 * 12 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)
        Pts(16) = p9(0) : Pts(17) = p9(1)
        Pts(18) = p10(0) : Pts(19) = p10(1)
        Pts(20) = p11(0) : Pts(21) = p11(1)
        Pts(22) = p12(0) : Pts(23) = p12(1)
        ' Repeating P1 closes the outline in the point list itself.
        Pts(24) = P1(0) : Pts(25) = P1(1)

        Return Pts

    End Function

    ''' <summary>
    ''' I-section with sloped inner flange faces. The corners follow ptdef_i, but each inner flange
    ''' face is shifted by ±Offs: lower at the flange tip and higher at the web.
    ''' </summary>
    Public Function ptdef_io(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                      ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim Offs As Double
        Dim Share As Double = 0.14

        ' Offs is a fixed fraction of a quarter of the flange overhang. With W=100 and S=6,
        ' (100-6)/4*0.14 = 3.29. So with F=10, the lower flange face runs from y 6.71 at the tip
        ' to y 13.29 at the web.
        Offs = (W - S) / 4 * Share

        Dim mittex As Double
        mittex = W / 2

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        ' Subtracting Offs here and adding it at p4 creates the slope. If Offs exceeded F, p3
        ' would drop below the bottom edge.
        p3(1) = P1(1) + F - Offs

        Dim p4(1) As Double
        p4(0) = P1(0) + mittex + S / 2
        p4(1) = P1(1) + F + Offs

        Dim p5(1) As Double
        p5(0) = P1(0) + mittex + S / 2
        p5(1) = P1(1) + H - F - Offs

        Dim p6(1) As Double
        p6(0) = P1(0) + W
        p6(1) = P1(1) + H - F + Offs

        Dim p7(1) As Double
        p7(0) = P1(0) + W
        p7(1) = P1(1) + H

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + H

        Dim p9(1) As Double
        p9(0) = P1(0)
        p9(1) = P1(1) + H - F + Offs

        Dim p10(1) As Double
        p10(0) = P1(0) + mittex - S / 2
        p10(1) = P1(1) + H - F - Offs

        Dim p11(1) As Double
        p11(0) = P1(0) + mittex - S / 2
        p11(1) = P1(1) + F + Offs

        Dim p12(1) As Double
        p12(0) = P1(0)
        p12(1) = P1(1) + F - Offs

        Dim Pts(1 * 2 * 12 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)
        Pts(16) = p9(0) : Pts(17) = p9(1)
        Pts(18) = p10(0) : Pts(19) = p10(1)
        Pts(20) = p11(0) : Pts(21) = p11(1)
        Pts(22) = p12(0) : Pts(23) = p12(1)
        Pts(24) = P1(0) : Pts(25) = P1(1)

        Return Pts

    End Function

    ''' <summary>
    ''' Plain W×H rectangle with its lower-left corner at P1, centered when Func is outside IpLeft.
    ''' Several codes and the ptdef_r, ptdef_o and ptdef_vkt wrappers end here.
    ''' </summary>
    Public Function ptdef_f(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                      ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1) + H

        Dim p4(1) As Double
        p4(0) = P1(0)
        p4(1) = P1(1) + H

        'P1 P2 P3 P4 P1
        Dim Pts(1 * 2 * 4 + 1) As Double
        ' The corner order is bottom-left, bottom-right, top-right, top-left, then back to
        ' bottom-left.
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = P1(0) : Pts(9) = P1(1)

        Return Pts

    End Function


    ''' <summary>
    ''' T-section standing on its flange. The bottom band from y 0 to F spans the full width W, and
    ''' the stem rises to H between x=FL and x=W-FR.
    ''' </summary>
    Public Function ptdef_t(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                      ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        'Template
        '                           5-------4-------3
        '                           |                |
        '                       6---7                2---1
        '                           |                |
        '                           8-------------------0

        'Profile Definition -------
        'StepPoint left
        'count from left bottom edge min. 4 Points max 10
        'Points are setup clockwise, start at (0,0)
        'Points are relative to (0,0)

        If FL = 0 And FR = 0 Then
            ' If neither leg is given, each leg defaults to half the overhang, which centers a
            ' stem of width S. Example: W=100, S=10 gives FL=FR=45, so the stem spans x 45 to 55.
            ' If only one leg is given, it is copied to the other. If both are given, they are
            ' used as-is and S has no effect.
            FL = (W - S) / 2
            FR = FL
        ElseIf FL = 0 Then
            FL = FR
        ElseIf FR = 0 Then
            FR = FL
        End If

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim P2(1) As Double
        P2(0) = P1(0) + W
        P2(1) = P1(1)

        Dim P3(1) As Double
        P3(0) = P1(0) + W
        P3(1) = P1(1) + F

        Dim P5(1) As Double
        P5(0) = P1(0) + W - FR
        P5(1) = P1(1) + F

        Dim P6(1) As Double
        P6(0) = P1(0) + W - FR
        P6(1) = P1(1) + H

        Dim P7(1) As Double
        P7(0) = P1(0) + FL
        P7(1) = P1(1) + H

        Dim P8(1) As Double
        P8(0) = P1(0) + FL
        P8(1) = P1(1) + F

        Dim P11(1) As Double
        P11(0) = P1(0)
        P11(1) = P1(1) + F

        ' Bound 17 holds 8 corners plus the repeated P1. The corners run P1, P2, P3, then along
        ' the flange top to the stem and back down to P11.
        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)

        Pts(2) = P2(0) : Pts(3) = P2(1)
        Pts(4) = P3(0) : Pts(5) = P3(1)

        'alle Punkte im Uhrzeigersinn
        Pts(6) = P5(0) : Pts(7) = P5(1)
        Pts(8) = P6(0) : Pts(9) = P6(1)
        Pts(10) = P7(0) : Pts(11) = P7(1)
        Pts(12) = P8(0) : Pts(13) = P8(1)

        Pts(14) = P11(0) : Pts(15) = P11(1)
        Pts(16) = P1(0)
        Pts(17) = P1(1)


        Return Pts

    End Function

    ''' <summary>
    ''' T-section with a tapered stem and sloped flange top, placed like ptdef_i. The stem is
    ''' S/2+Offs wide on each side of center at the flange, narrowing to S/2-Offs at the top.
    ''' </summary>
    Public Function ptdef_to(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                          ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim Offs As Double
        Dim Share As Double = 0.04

        ' The share here is smaller than in ptdef_io. Example: W=100, S=10 gives Offs = 90/4*0.04
        ' = 0.9.
        Offs = (W - S) / 4 * Share

        '---------------------------------------------------

        Dim mittex As Double
        mittex = W / 2

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1) + F - Offs


        Dim p4(1) As Double
        ' With W=100, S=10, F=10 and Offs=0.9, the right stem foot sits at (55.9, 10.9) relative
        ' to P1.
        p4(0) = P1(0) + mittex + S / 2 + Offs
        p4(1) = P1(1) + F + Offs

        Dim p5(1) As Double
        ' At the top, the stem edge moves in by Offs, for example to x 54.1. This taper is
        ' mirrored on the left by p6 and p7.
        p5(0) = P1(0) + mittex + S / 2 - Offs
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        p6(0) = P1(0) + mittex - S / 2 + Offs
        p6(1) = P1(1) + H

        Dim p7(1) As Double
        p7(0) = P1(0) + mittex - S / 2 - Offs
        p7(1) = P1(1) + F + Offs

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + F - Offs


        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)
        Pts(16) = P1(0) : Pts(17) = P1(1)

        Return Pts
    End Function



    ''' <summary>
    ''' Z-like step shape, always left-aligned at anchor+VH with no IpLeft check. The bottom band
    ''' spans x 0 to W-FR, the middle web spans FL to W-FR, and the top band spans FL to W. Example:
    ''' W=100, FL=FR=40 gives a web from x 40 to 60.
    ''' </summary>
    Public Function ptdef_zh(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                              ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        ' Unlike the centered generators, Func is never consulted, so P1 is simply the anchor plus
        ' VH.
        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W - FR
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W - FR
        p3(1) = P1(1) + H - F

        Dim p4(1) As Double
        p4(0) = P1(0) + W
        p4(1) = P1(1) + H - F

        Dim p5(1) As Double
        p5(0) = P1(0) + W
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        p6(0) = P1(0) + FL
        p6(1) = P1(1) + H

        Dim p7(1) As Double
        p7(0) = P1(0) + FL
        p7(1) = P1(1) + F

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + F


        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)
        Pts(16) = P1(0) : Pts(17) = P1(1)

        Return Pts
    End Function

    ''' <summary>
    ''' U channel open to the right. The web of thickness S lies on the left, and flanges of
    ''' thickness F run out to x=W at the bottom and top. It is centered unless Func is in IpLeft.
    ''' </summary>
    Public Function ptdef_u(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                             ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        If Not IpLeft.Contains(Func) Then P1(0) = P1(0) - W / 2
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1) + F

        Dim p4(1) As Double
        ' The web thickness comes from S here, while ptdef_us derives it from W-FL.
        p4(0) = P1(0) + S
        p4(1) = P1(1) + F

        Dim p5(1) As Double
        p5(0) = P1(0) + S
        p5(1) = P1(1) + H - F

        Dim p6(1) As Double
        p6(0) = P1(0) + W
        p6(1) = P1(1) + H - F

        Dim p7(1) As Double
        p7(0) = P1(0) + W
        p7(1) = P1(1) + H

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + H

        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)

        Pts(16) = P1(0)
        Pts(17) = P1(1)

        Return Pts

    End Function

    ''' <summary>
    ''' U channel open to the right, with sloped inner flange faces, always left-aligned at
    ''' anchor+VH. The inner faces sit at F-Offs at the flange tips and F+Offs at the web, mirrored
    ''' at the top.
    ''' </summary>
    Public Function ptdef_uo(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                              ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim Offs As Double
        Dim Share As Double = 0.08
        Dim mw As Double

        ' mw is the full flange overhang W-S, unlike the quarter overhang used by ptdef_io and
        ' ptdef_to.
        mw = (W - S) / 2

        ' Sections taller than 300 use a flatter slope. Example: W=100, S=10 gives Offs=3.6 at
        ' H=200 but 2.25 at H=400.
        If H > 300 Then Share = 0.05

        Offs = mw * Share


        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        ' With F=10 and Offs=3.6, the lower inner face runs from y 6.4 at x=W to y 13.6 at the
        ' web.
        p3(1) = P1(1) + F - Offs

        Dim p4(1) As Double
        p4(0) = P1(0) + S
        p4(1) = P1(1) + F + Offs

        Dim p5(1) As Double
        p5(0) = P1(0) + S
        p5(1) = P1(1) + H - F - Offs

        Dim p6(1) As Double
        p6(0) = P1(0) + W
        p6(1) = P1(1) + H - F + Offs

        Dim p7(1) As Double
        p7(0) = P1(0) + W
        p7(1) = P1(1) + H

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + H

        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)

        Pts(16) = P1(0)
        Pts(17) = P1(1)

        Return Pts

    End Function

    ''' <summary>
    ''' Z-section whose outline spans exactly W, from x=-FL to x=W-FL relative to P1. The web of
    ''' thickness W-FL-FR starts at P1. The bottom flange runs right to W-FL, and the top flange
    ''' runs left to -FL.
    ''' </summary>
    Public Function ptdef_z(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                             ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W - FL
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W - FL
        p3(1) = P1(1) + F

        Dim p4(1) As Double
        ' Example: W=100, FL=40, FR=50 gives a web 10 wide from x 0 to 10, a bottom flange to x 60
        ' and a top flange from x -40.
        p4(0) = P1(0) + W - FL - FR
        p4(1) = P1(1) + F

        Dim p5(1) As Double
        p5(0) = P1(0) + W - FL - FR
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        ' This vertex lies left of P1, so the outline extends past anchor+VH even though no
        ' centering shift is applied.
        p6(0) = P1(0) - FL
        p6(1) = P1(1) + H

        Dim p7(1) As Double
        p7(0) = P1(0) - FL
        p7(1) = P1(1) + H - F

        Dim p8(1) As Double
        p8(0) = P1(0)
        p8(1) = P1(1) + H - F

        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = p7(0) : Pts(13) = p7(1)
        Pts(14) = p8(0) : Pts(15) = p8(1)
        Pts(16) = P1(0)
        Pts(17) = P1(1)

        Return Pts

    End Function



    ''' <summary>
    ''' Bottom band of full width W and height F, and a top band from x 0 to W-FR. Between them, the
    ''' section is bounded by x=FL on the left and x=W-FR on the right. It is always left-aligned at
    ''' anchor+VH.
    ''' </summary>
    Public Function ptdef_hs(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                              ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim mittex As Double
        mittex = W / 2

        ' A missing leg copies the other one. Unlike ptdef_t, there is no fallback when both are
        ' zero, so both stay 0.
        If FL = 0 Then
            FL = FR
        ElseIf FR = 0 Then
            FR = FL
        End If

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim P2(1) As Double
        P2(0) = P1(0) + W
        P2(1) = P1(1)

        Dim P3(1) As Double
        P3(0) = P1(0) + W
        P3(1) = P1(1) + F

        Dim P4(1) As Double
        P4(0) = P1(0) + W - FR
        P4(1) = P1(1) + F

        Dim P5(1) As Double
        P5(0) = P1(0) + W - FR
        P5(1) = P1(1) + H

        Dim P6(1) As Double
        P6(0) = P1(0)
        P6(1) = P1(1) + H

        Dim P7(1) As Double
        P7(0) = P1(0)
        P7(1) = P1(1) + H - F

        Dim P8(1) As Double
        P8(0) = P1(0) + FL
        P8(1) = P1(1) + H - F

        Dim P9(1) As Double
        P9(0) = P1(0) + FL
        P9(1) = P1(1) + F

        Dim P10(1) As Double
        P10(0) = P1(0)
        P10(1) = P1(1) + F

        Dim Pts(1 * 2 * 10 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = P2(0) : Pts(3) = P2(1)
        Pts(4) = P3(0) : Pts(5) = P3(1)
        Pts(6) = P4(0) : Pts(7) = P4(1)
        Pts(8) = P5(0) : Pts(9) = P5(1)
        Pts(10) = P6(0) : Pts(11) = P6(1)
        Pts(12) = P7(0) : Pts(13) = P7(1)
        Pts(14) = P8(0) : Pts(15) = P8(1)
        Pts(16) = P9(0) : Pts(17) = P9(1)
        Pts(18) = P10(0) : Pts(19) = P10(1)

        Pts(20) = P1(0) : Pts(21) = P1(1)

        Return Pts

    End Function


    ''' <summary>
    ''' U channel open to the left. The right edge is the full height at x=W, and the flanges of
    ''' thickness F reach back to x=0. The web therefore spans x FL to W, and its thickness is W-FL.
    ''' </summary>
    Public Function ptdef_us(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                              ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim P2(1) As Double
        P2(0) = P1(0) + W
        P2(1) = P1(1)

        Dim P3(1) As Double
        P3(0) = P1(0) + W
        P3(1) = P1(1) + H

        Dim P4(1) As Double
        P4(0) = P1(0)
        P4(1) = P1(1) + H

        Dim P5(1) As Double
        P5(0) = P1(0)
        P5(1) = P1(1) + H - F

        Dim P6(1) As Double
        P6(0) = P1(0) + FL
        P6(1) = P1(1) + H - F

        Dim P7(1) As Double
        P7(0) = P1(0) + FL
        P7(1) = P1(1) + F

        Dim P8(1) As Double
        P8(0) = P1(0)
        P8(1) = P1(1) + F

        Dim Pts(1 * 2 * 8 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = P2(0) : Pts(3) = P2(1)
        Pts(4) = P3(0) : Pts(5) = P3(1)
        Pts(6) = P4(0) : Pts(7) = P4(1)
        Pts(8) = P5(0) : Pts(9) = P5(1)
        Pts(10) = P6(0) : Pts(11) = P6(1)
        Pts(12) = P7(0) : Pts(13) = P7(1)
        Pts(14) = P8(0) : Pts(15) = P8(1)

        Pts(16) = P1(0)
        Pts(17) = P1(1)
        Return Pts

    End Function

    ''' <summary>
    ''' Rectangle outline; identical to ptdef_f for the same arguments.
    ''' </summary>
    Public Function ptdef_r(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                             ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function

    Public Function ptdef_o(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                     ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        ' If one dimension is zero, it takes the other's value, giving a square. When both are
        ' zero, the outline stays degenerate.
        If W = 0 Then W = H Else If H = 0 Then H = W
        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function
    ''' <summary>
    ''' Round profiles are represented by the W×H rectangle produced through ptdef_o, so a single
    ''' given dimension yields its bounding square.
    ''' </summary>
    Public Function ptdef_rnd(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                               ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        Return ptdef_o(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function
    ''' <summary>
    ''' Angle with a full-width leg of thickness F along the top and a vertical leg from x=FL to W
    ''' down to y 0. P1 itself is not a vertex.
    ''' </summary>
    Public Function ptdef_lx(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                  ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + FL
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1)

        Dim p4(1) As Double
        p4(0) = P1(0) + W
        p4(1) = P1(1) + H

        Dim p5(1) As Double
        p5(0) = P1(0)
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        p6(0) = P1(0)
        p6(1) = P1(1) + H - F

        Dim p7(1) As Double
        p7(0) = P1(0) + FL
        p7(1) = P1(1) + H - F

        Dim Pts(1 * 2 * 6 + 1) As Double
        ' The list starts and closes at p2 (FL,0), giving 6 corners plus the repeat, which fits
        ' upper bound 13.
        Pts(0) = p2(0) : Pts(1) = p2(1)
        Pts(2) = p3(0) : Pts(3) = p3(1)
        Pts(4) = p4(0) : Pts(5) = p4(1)
        Pts(6) = p5(0) : Pts(7) = p5(1)
        Pts(8) = p6(0) : Pts(9) = p6(1)
        Pts(10) = p7(0) : Pts(11) = p7(1)
        Pts(12) = p2(0) : Pts(13) = p2(1)

        Return Pts

    End Function

    ''' <summary>
    ''' Angle with a full-width bottom leg of thickness F and a vertical leg from x 0 to W-FR rising
    ''' to H. It is always left-aligned and serves L, LO and LR.
    ''' </summary>
    Public Function ptdef_l(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                  ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W
        p3(1) = P1(1) + F

        Dim p4(1) As Double
        p4(0) = P1(0) + W - FR
        p4(1) = P1(1) + F

        Dim p5(1) As Double
        p5(0) = P1(0) + W - FR
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        p6(0) = P1(0)
        p6(1) = P1(1) + H

        Dim Pts(1 * 2 * 6 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = P1(0) : Pts(13) = P1(1)

        Return Pts
    End Function

    ''' <summary>
    ''' Angle with a vertical leg from x 0 to W-FR and a full-width top leg from y H-F to H. It is
    ''' always left-aligned.
    ''' </summary>
    Public Function ptdef_lv(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                  ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim p2(1) As Double
        p2(0) = P1(0) + W - FR
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + W - FR
        p3(1) = P1(1) + H - F

        Dim p4(1) As Double
        p4(0) = P1(0) + W
        p4(1) = P1(1) + H - F

        Dim p5(1) As Double
        p5(0) = P1(0) + W
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        p6(0) = P1(0)
        p6(1) = P1(1) + H

        Dim Pts(1 * 2 * 6 + 1) As Double
        Pts(0) = P1(0) : Pts(1) = P1(1)
        Pts(2) = p2(0) : Pts(3) = p2(1)
        Pts(4) = p3(0) : Pts(5) = p3(1)
        Pts(6) = p4(0) : Pts(7) = p4(1)
        Pts(8) = p5(0) : Pts(9) = p5(1)
        Pts(10) = p6(0) : Pts(11) = p6(1)
        Pts(12) = P1(0) : Pts(13) = P1(1)

        Return Pts

    End Function


    ''' <summary>
    ''' Hexagon centered horizontally on anchor+VH, spanning y 0 to H, with its widest points at
    ''' mid-height. It serves 6K and SKT.
    ''' </summary>
    Public Function ptdef_6k(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                  ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()

        Dim P1(1) As Double
        P1(0) = BasP(0) + VH '' offset von links
        P1(1) = BasP(1)

        Dim OffW As Double
        ' OffW sets half the width of the bottom and top edges. The mid-height corners lie 2*OffW
        ' out on each side. Example: W=34.6410162 gives OffW=10, so the corners sit at x ±10 on
        ' the bottom and top edges and ±20 at H/2.
        OffW = W / 3.46410162

        Dim p2(1) As Double
        p2(0) = P1(0) + OffW
        p2(1) = P1(1)

        Dim p3(1) As Double
        p3(0) = P1(0) + OffW * 2
        p3(1) = P1(1) + H / 2

        Dim p4(1) As Double
        p4(0) = P1(0) + OffW
        p4(1) = P1(1) + H

        Dim p5(1) As Double
        p5(0) = P1(0) - OffW
        p5(1) = P1(1) + H

        Dim p6(1) As Double
        ' The mirrored corners on the left of P1 keep the hexagon symmetric about anchor+VH,
        ' without any IpLeft shift.
        p6(0) = P1(0) - (2 * OffW)
        p6(1) = P1(1) + H / 2

        Dim p7(1) As Double
        p7(0) = P1(0) - OffW
        p7(1) = P1(1)

        Dim Pts(1 * 2 * 6 + 1) As Double
        ' The list starts and closes at p2 on the bottom edge, not at P1, which is the hexagon's
        ' bottom-center.
        Pts(0) = p2(0) : Pts(1) = p2(1)
        Pts(2) = p3(0) : Pts(3) = p3(1)
        Pts(4) = p4(0) : Pts(5) = p4(1)
        Pts(6) = p5(0) : Pts(7) = p5(1)
        Pts(8) = p6(0) : Pts(9) = p6(1)
        Pts(10) = p7(0) : Pts(11) = p7(1)
        Pts(12) = p2(0) : Pts(13) = p2(1)

        Return Pts

    End Function


    ''' <summary>
    ''' Rectangle outline; delegates to ptdef_f with unchanged arguments.
    ''' </summary>
    Public Function ptdef_vkt(ByVal BasP As Object, ByVal W As Double, ByVal H As Double, ByVal S As Double, ByVal F As Double,
                                 ByVal FL As Double, ByVal FR As Double, ByVal Func As Integer, ByVal Rad As Double, ByVal VH As Double) As Double()
        Return ptdef_f(BasP, W, H, S, F, FL, FR, Func, Rad, VH)
    End Function

#Region "Profile generation functions"

    Private IpMid() As Integer = New Integer() {30, 31, 32, 33, 90, 91, 92, 93, 94, 95}
    ''' <summary>
    ''' Func codes listed here keep the left edge at anchor+VH in ptdef_i, ptdef_io, ptdef_f,
    ''' ptdef_t, ptdef_to and ptdef_u. Any other code centers those outlines on that point.
    ''' </summary>
    Private IpLeft() As Integer = New Integer() {14, 20, 21, 22, 23, 24, 40, 41, 42, 43, 44, 45, 46, 50, 51}

#End Region

End Module
