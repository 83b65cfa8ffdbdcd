' Implements ellipsoid geodesy in radians: Lambert conformal conic and a series form of transverse
' Mercator, both forward and inverse, plus geographic to Cartesian conversion and back, and a
' seven-parameter similarity transform. Each projection has a long overload and a short one. The
' long overload derives the constants (lambdac, c, n, xs, ys) from the ellipsoid and origin, then
' calls the short overload, which takes them ready-made, so a caller can compute them once for
' many points. The projections share the isometric latitude, which ALG0001 computes and ALG0002
' inverts by iteration.
Option Strict On
Option Explicit On
Namespace GeoProjections
Public Class MyALGO

    ''' <summary>
    ''' IsSecant chooses the constants: ALG0054 uses the two parallels Phi1 and Phi2 and ignores k0,
    ''' while ALG0019 uses Phi0 with scale k0 and ignores Phi1 and Phi2.
    ''' </summary>
    Public Shared Sub ALG0003(ByVal IsSecant As Boolean, ByVal lambda As Double, ByVal Phi As Double, ByVal a As Double, ByVal e As Double, ByVal k0 As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal Phi1 As Double, ByVal Phi2 As Double, ByVal x0 As Double, ByVal y0 As Double, ByRef X As Double, ByRef Y As Double)
        Dim lambdac As Double
        Dim c As Double
        Dim n As Double
        Dim xs As Double
        Dim ys As Double
        If (IsSecant) Then
            ALG0054(a, e, lambda0, Phi0, Phi1, Phi2, x0, y0, lambdac, c, n, xs, ys)
        Else
            ALG0019(a, e, lambda0, Phi0, k0, x0, y0, lambdac, c, n, xs, ys)
        End If

        ALG0003(lambda, Phi, e, c, n, lambdac, xs, ys, X, Y)
    End Sub

    ''' <summary>
    ''' The point lies at radius c·exp(-n·L) from the pole image (xs, ys), turned by n·(lambda -
    ''' lambdac) from the negative Y axis. With ALG0019 constants, lambda = lambdac and Phi = Phi0,
    ''' the radius is k0·N0·cot(Phi0), so X = x0 and Y = ys - k0·N0·cot(Phi0) = y0.
    ''' </summary>
    Public Shared Sub ALG0003(ByVal lambda As Double, ByVal Phi As Double, ByVal e As Double, ByVal c As Double, ByVal n As Double, ByVal lambdac As Double, ByVal xs As Double, ByVal ys As Double, ByRef X As Double, ByRef Y As Double)

        Dim L As Double

        ALG0001(Phi, e, L)

        X = xs + c * Math.Exp(-n * L) * Math.Sin(n * (lambda - lambdac))

        Y = ys - c * Math.Exp(-n * L) * Math.Cos(n * (lambda - lambdac))
    End Sub

    Public Shared Sub ALG0004(ByVal IsSecant As Boolean, ByVal X As Double, ByVal Y As Double, ByVal a As Double, ByVal e As Double, ByVal k0 As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal Phi1 As Double, ByVal Phi2 As Double, ByVal x0 As Double, ByVal y0 As Double, ByVal Eps As Double, ByRef Lambda As Double, ByRef Phi As Double)
        Dim lambdac As Double
        Dim c As Double
        Dim n As Double
        Dim xs As Double
        Dim ys As Double
        If (IsSecant) Then
            ALG0054(a, e, lambda0, Phi0, Phi1, Phi2, x0, y0, lambdac, c, n, xs, ys)
        Else
            ALG0019(a, e, lambda0, Phi0, k0, x0, y0, lambdac, c, n, xs, ys)
        End If

        ALG0004(X, Y, e, c, n, lambdac, xs, ys, Eps, Lambda, Phi)
    End Sub

    ''' <summary>
    ''' Inverts ALG0003: r is the distance from (xs, ys) and g the angle from the negative Y axis,
    ''' so lambda = lambdac + g/n, and L solves r = c·exp(-n·L). At r = c, L is 0, which ALG0002
    ''' turns into latitude 0. Eps is the convergence threshold for ALG0002.
    ''' </summary>
    Public Shared Sub ALG0004(ByVal X As Double, ByVal Y As Double, ByVal e As Double, ByVal c As Double, ByVal n As Double, ByVal lambdac As Double, ByVal xs As Double, ByVal ys As Double, ByVal Eps As Double, ByRef Lambda As Double, ByRef Phi As Double)
        Dim r As Double
        Dim g As Double
        Dim L As Double

        r = Math.Sqrt(Math.Pow(X - xs, 2) + Math.Pow(Y - ys, 2))
        g = Math.Atan((X - xs) / (ys - Y))
        Lambda = lambdac + g / n :'XR:PLG:P531:481:48

        L = -1 / n * Math.Log(r / c)
        ALG0002(L, e, Eps, Phi)
    End Sub

    Public Shared Sub ALG0030(ByVal lambda As Double, ByVal Phi As Double, ByVal a As Double, ByVal e As Double, ByVal k0 As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal x0 As Double, ByVal y0 As Double, ByRef X As Double, ByRef Y As Double)
        Dim lambdac As Double
        Dim n As Double
        Dim xs As Double
        Dim ys As Double
        ALG0052(a, e, k0, lambda0, Phi0, x0, y0, lambdac, n, xs, ys)
        ALG0030(lambda, Phi, e, lambdac, n, xs, ys, X, Y)
    End Sub

    ''' <summary>
    ''' Works like a complex series: from L and lambda - lambdac it builds spherical coordinates C4
    ''' (along the meridian) and LpDeg (across it), adds four ellipsoid harmonics with ALG0028
    ''' weights and scales by n. At lambda = lambdac, LpRad and LpDeg are 0, every sinh term
    ''' vanishes and X = xs.
    ''' </summary>
    Public Shared Sub ALG0030(ByVal lambda As Double, ByVal Phi As Double, ByVal e As Double, ByVal lambdac As Double, ByVal n As Double, ByVal xs As Double, ByVal ys As Double, ByRef X As Double, ByRef Y As Double)

        Dim M0() As Double
        Dim e2 As Double
        Dim MVx As Double
        Dim MVy As Double
        Dim LVx As Double
        Dim LVy As Double
        Dim L As Double
        Dim LpRad As Double
        Dim C4 As Double
        Dim LpDeg As Double

        e2 = Math.Pow(e, 2) : 'XR:VAS:P192

        ALG0028(e2, M0)

        ALG0001(Phi, e, L) : 'XR:PLG:P542:561

        LpRad = Math.Asin(Math.Sin(lambda - lambdac) / Math.Cosh(L)) : ' en radians

        ' LpDeg is not in degrees: ALG0001 with e = 0 returns ln(tan(π/4 + LpRad/2)), the
        ' spherical isometric value of LpRad.
        ALG0001(LpRad, 0.0, LpDeg)

        C4 = Math.Atan(Math.Sinh(L) / Math.Cos(lambda - lambdac))

        LVy = n * M0(0) * C4

        LVx = n * M0(0) * LpDeg : 'XR:PLG:P542:568

        ' M0(r) is of order e2^r, so each later harmonic is smaller than the one before.
        For r As Integer = 1 To 4
            ' Calcul des termes permettant d'obtenir les longitudes développées
            LVy = LVy + n * M0(r) * Math.Sin(2 * r * C4) * Math.Cosh(2 * r * LpDeg) : 'XR:PLG:P542:569

            LVx = LVx + n * M0(r) * Math.Cos(2 * r * C4) * Math.Sinh(2 * r * LpDeg) : 'XR:PLG:P542:570

        Next

        MVx = LVx

        MVy = LVy

        X = xs + MVx : 'XR:PLG:P542:572

        Y = ys + MVy : 'XR:PLG:P542:573
    End Sub

    Public Shared Sub ALG0031(ByVal X As Double, ByVal Y As Double, ByVal a As Double, ByVal e As Double, ByVal k0 As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal x0 As Double, ByVal y0 As Double, ByVal Eps As Double, ByRef Lambda As Double, ByRef Phi As Double)
        Dim e2 As Double
        Dim lambdac As Double
        Dim n As Double
        Dim xs As Double
        Dim ys As Double


        e2 = Math.Pow(e, 2)

        ALG0052(a, e, k0, lambda0, Phi0, x0, y0, lambdac, n, xs, ys)

        ALG0031(X, Y, e, lambdac, n, xs, ys, Eps, Lambda, Phi)

    End Sub

    ''' <summary>
    ''' Runs ALG0030 backwards: it removes the offset and the n·M0(0) scale, subtracts the harmonics
    ''' with the inverse weights of ALG0029 and applies the spherical formulas. These give lambda
    ''' and the conformal latitude LLTpRad. ALG0001 with e = 0 turns that into an isometric
    ''' latitude, and ALG0002 solves it on the ellipsoid e.
    ''' </summary>
    Public Shared Sub ALG0031(ByVal X As Double, ByVal Y As Double, ByVal e As Double, ByVal lambdac As Double, ByVal n As Double, ByVal xs As Double, ByVal ys As Double, ByVal Eps As Double, ByRef Lambda As Double, ByRef Phi As Double)

        Dim e2 As Double
        Dim M0() As Double
        Dim MVy As Double
        Dim MVx As Double
        Dim LVy As Double
        Dim LVx As Double
        Dim LLTpRad As Double
        Dim LToRad As Double

        e2 = Math.Pow(e, 2)

        ALG0029(e2, M0)

        MVy = (Y - ys) / (n * M0(0))
        MVx = (X - xs) / (n * M0(0))

        LVy = MVy
        LVx = MVx
        For r As Integer = 1 To 4
            ' The corrections use MVy and MVx, the start values, not the running sums, so the
            ' series is applied in one pass with no iteration.
            LVy = LVy - (M0(r) * Math.Sin(2 * r * MVy) * Math.Cosh(2 * r * MVx))
            LVx = LVx - (M0(r) * Math.Cos(2 * r * MVy) * Math.Sinh(2 * r * MVx))
        Next

        Lambda = lambdac + Math.Atan(Math.Sinh(LVx) / Math.Cos(LVy))

        LLTpRad = Math.Asin(Math.Sin(LVy) / Math.Cosh(LVx)) : 'radians

        ALG0001(LLTpRad, 0.0, LToRad)

        ALG0002(LToRad, e, Eps, Phi)

    End Sub

    ''' <summary>
    ''' Isometric latitude L = ln(tan(π/4 + Phi/2)·((1 - e·sinPhi)/(1 + e·sinPhi))^(e/2)). Phi = 0
    ''' gives L = 0, and e = 0 gives the spherical value.
    ''' </summary>
    Public Shared Sub ALG0001(ByVal Phi As Double, ByVal e As Double, ByRef L As Double)

        L = Math.Log(Math.Tan(Math.PI / 4 + Phi / 2) * Math.Pow((1 - e * Math.Sin(Phi)) / (1 + e * Math.Sin(Phi)), e / 2))
    End Sub

    ''' <summary>
    ''' Starts from the spherical answer 2·atan(exp L) - π/2, then recomputes with the ellipsoid
    ''' factor at the previous Phi until two successive values differ by at most eps. For L = 0 the
    ''' first estimate equals the starting PhiP of 0, so the loop is skipped.
    ''' </summary>
    Public Shared Sub ALG0002(ByVal L As Double, ByVal e As Double, ByVal eps As Double, ByRef Phi As Double)
        Dim PhiP As Double

        PhiP = 0.0# : 'XR:PLG:P531:487

        Phi = 2 * Math.Atan(Math.Exp(L)) - Math.PI / 2

        While Math.Abs(Phi - PhiP) > eps

            PhiP = Phi

            Phi = 2 * Math.Atan(Math.Exp(L) * (Math.Pow((1 + e * Math.Sin(PhiP)) / (1 - e * Math.Sin(PhiP)), e / 2))) - (Math.PI / 2.0#)

        End While

    End Sub


    ''' <summary>
    ''' (N + h)·cosPhi is the distance from the polar axis, which Lambda splits into X and Y. For
    ''' example, Phi = 0, Lambda = 0 and h = 0 give N = a and therefore (a, 0, 0).
    ''' </summary>
    Public Shared Sub ALG0009(ByVal Lambda As Double, ByVal Phi As Double, ByVal h As Double, ByVal a As Double, ByVal e As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim N As Double

        ALG0021(Phi, a, e, N)

        X = (N + h) * Math.Cos(Phi) * Math.Cos(Lambda)

        Y = (N + h) * Math.Cos(Phi) * Math.Sin(Lambda)

        Z = (N * (1 - Math.Pow(e, 2.0#)) + h) * Math.Sin(Phi)

    End Sub

    ''' <summary>
    ''' When X ≤ 0, π is added to Atan(Y/X) with the sign of Y. X = -1, Y = 1 gives -π/4 + π = 3π/4,
    ''' and X = -1, Y = -1 gives π/4 - π = -3π/4. Phi is refined from a closed-form first estimate
    ''' until the change is at most Eps, and h = p/cosPhi - N.
    ''' </summary>
    Public Shared Sub ALG0012(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal a As Double, ByVal e As Double, ByVal Eps As Double, ByRef Lambda As Double, ByRef Phi As Double, ByRef h As Double)
        Dim OldPhi As Double
        Dim q1 As Short
        Dim q2 As Short

        q1 = 0
        If (X <= 0.0#) Then q1 = 1
        q2 = 1
        If (Y < 0.0#) Then q2 = -1


        Lambda = Math.Atan(Y / X) + Math.PI * q1 * q2 : 'XR:GEO:P34:28

        OldPhi = 0.0#

        Phi = Math.Atan(Z / (Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2)) * (1 - a * Math.Pow(e, 2) / Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2) + Math.Pow(Z, 2))))) : 'XR:GEO:P346

        While (Math.Abs(Phi - OldPhi) > (Eps))

            OldPhi = Phi

            Phi = Math.Atan(Z / Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2)) * 1.0# / (1.0# - a * Math.Pow(e, 2) * Math.Cos(OldPhi) / (Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2)) * Math.Sqrt(1.0# - Math.Pow(e, 2) * Math.Pow(Math.Sin(OldPhi), 2)))))

        End While

        h = Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2)) / Math.Cos(Phi) - a / Math.Sqrt(1 - Math.Pow(e, 2) * Math.Pow(Math.Sin(Phi), 2))
    End Sub

    ''' <summary>
    ''' V = (dx, dy, dz) + s·U + a rotation of U that is linear in rx, ry and rz, so the angles must
    ''' be small and in radians. s is a full factor: s = 1 with no translation or rotation returns U
    ''' unchanged.
    ''' </summary>
    Public Shared Sub ALG0013(ByVal U As MyTriPoint, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double, ByVal s As Double, ByRef V As MyTriPoint)
        Dim Vx As Double
        Dim Vy As Double
        Dim Vz As Double

        Vx = dx + U.X * s + U.Z * ry - U.Y * rz
        Vy = dy + U.Y * s + U.X * rz - U.Z * rx
        Vz = dz + U.Z * s + U.Y * rx - U.X * ry

        V = New MyTriPoint(Vx, Vy, Vz)
    End Sub

    ''' <summary>
    ''' With n = sin Phi0, c and ys are set so that the point (lambda0, Phi0) maps to (x0, y0). At
    ''' Phi0 = 0, 1/Tan gives an infinite c and ys.
    ''' </summary>
    Public Shared Sub ALG0019(ByVal a As Double, ByVal e As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal k0 As Double, ByVal x0 As Double, ByVal y0 As Double, ByRef lambdac As Double, ByRef c As Double, ByRef n As Double, ByRef xs As Double, ByRef ys As Double)
        Dim N0 As Double
        Dim L As Double
        lambdac = lambda0 : 'XR:PLG:P529:438

        n = Math.Sin(Phi0) : 'XR:PLG:P529:443:45

        ALG0021(Phi0, a, e, N0)      'XR:PLG:P529:443:40
        ALG0001(Phi0, e, L)
        c = k0 * N0 * (1 / Math.Tan(Phi0)) * Math.Exp(n * L) : 'XR:PLG:P529:443:42

        xs = x0 : 'XR:PLG:P529:443:48
        ys = y0 + k0 * N0 * (1 / Math.Tan(Phi0)) : 'XR:PLG:P529:443:49
    End Sub

    ''' <summary>
    ''' Prime-vertical radius of curvature; it equals a at the equator and grows toward the poles.
    ''' </summary>
    Public Shared Sub ALG0021(ByVal Phi As Double, ByVal a As Double, ByVal e As Double, ByRef N As Double)
        N = a / Math.Sqrt(1 - Math.Pow(e, 2) * Math.Pow(Math.Sin(Phi), 2)) : 'XR:GEO:P34:27
    End Sub

    Public Shared Sub ALG0025(ByVal e2 As Double, ByRef C() As Double)

        ReDim C(4)

        C(0) = 1 - e2 / 4 - 3 * Math.Pow(e2, 2) / 64 - 5 * Math.Pow(e2, 3) / 256 - 175 * Math.Pow(e2, 4) / 16384
        C(1) = -3 * e2 / 8 - 3 * Math.Pow(e2, 2) / 32 - 45 * Math.Pow(e2, 3) / 1024 - 105 * Math.Pow(e2, 4) / 4096
        C(2) = 15 * Math.Pow(e2, 2) / 256 + 45 * Math.Pow(e2, 3) / 1024 + 525 * Math.Pow(e2, 4) / 16384
        C(3) = -35 * Math.Pow(e2, 3) / 3072 - 175 * Math.Pow(e2, 4) / 12288
        C(4) = 315 * Math.Pow(e2, 4) / 131072

    End Sub

    ''' <summary>
    ''' beta = C0·Phi + Σ Ci·sin(2i·Phi) is the meridian distance from the equator for a semi-axis
    ''' of 1, and Phi = 0 gives 0. ALG0052 scales it by k0·a.
    ''' </summary>
    Public Shared Sub ALG0026(ByVal Phi As Double, ByVal e2 As Double, ByRef beta As Double)
        Dim Cr() As Double

        Call ALG0025(e2, Cr)

        beta = Cr(0) * Phi

        For i As Integer = 1 To 4

            beta = beta + Cr(i) * Math.Sin(2 * i * Phi)

        Next i

    End Sub

    ''' <summary>
    ''' C(0) matches ALG0025 and ALG0029, so both directions share the scale n·C(0). From C(1)
    ''' onward the forward and inverse weights differ.
    ''' </summary>
    Public Shared Sub ALG0028(ByVal e2 As Double, ByRef C() As Double)
        ReDim C(4)

        C(0) = 1 - e2 / 4 - 3 * Math.Pow(e2, 2) / 64 - 5 * Math.Pow(e2, 3) / 256 - 175 * Math.Pow(e2, 4) / 16384
        C(1) = 1 * e2 / 8 - 1 * Math.Pow(e2, 2) / 96 - 9 * Math.Pow(e2, 3) / 1024 - 901 * Math.Pow(e2, 4) / 184320
        C(2) = 13 * Math.Pow(e2, 2) / 768 + 17 * Math.Pow(e2, 3) / 5120 - 311 * Math.Pow(e2, 4) / 737280
        C(3) = 61 * Math.Pow(e2, 3) / 15360 + 899 * Math.Pow(e2, 4) / 430080
        C(4) = 49561 * Math.Pow(e2, 4) / 41287680

    End Sub

    Public Shared Sub ALG0029(ByVal e2 As Double, ByRef C() As Double)
        ReDim C(4)

        C(0) = 1 - e2 / 4 - 3 * Math.Pow(e2, 2) / 64 - 5 * Math.Pow(e2, 3) / 256 - 175 * Math.Pow(e2, 4) / 16384
        C(1) = 1 * e2 / 8 + 1 * Math.Pow(e2, 2) / 48 + 7 * Math.Pow(e2, 3) / 2048 + 1 * Math.Pow(e2, 4) / 61440
        C(2) = 1 * Math.Pow(e2, 2) / 768 + 3 * Math.Pow(e2, 3) / 1280 + 559 * Math.Pow(e2, 4) / 368640
        C(3) = 17 * Math.Pow(e2, 3) / 30720 + 283 * Math.Pow(e2, 4) / 430080
        C(4) = 4397 * Math.Pow(e2, 4) / 41287680

    End Sub

    ''' <summary>
    ''' n = k0·a is the scale. ys moves the northing back by the meridian distance to Phi0, so that
    ''' Phi0 on the central meridian maps to y0, within the series accuracy.
    ''' </summary>
    Public Shared Sub ALG0052(ByVal a As Double, ByVal e As Double, ByVal k0 As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal x0 As Double, ByVal y0 As Double, ByRef lambdac As Double, ByRef n As Double, ByRef xs As Double, ByRef ys As Double)
        Dim M0 As Double

        Dim e2 As Double

        e2 = Math.Pow(e, 2)

        lambdac = lambda0

        n = k0 * a

        xs = x0


        ALG0026(Phi0, e2, M0)

        ys = y0 - n * M0
    End Sub

    ''' <summary>
    ''' n and c make the scale n·r/(N·cosPhi) equal 1 at both Phi1 and Phi2. ys then places the
    ''' origin parallel Phi0 at y0.
    ''' </summary>
    Public Shared Sub ALG0054(ByVal a As Double, ByVal e As Double, ByVal lambda0 As Double, ByVal Phi0 As Double, ByVal Phi1 As Double, ByVal Phi2 As Double, ByVal x0 As Double, ByVal y0 As Double, ByRef lambdac As Double, ByRef c As Double, ByRef n As Double, ByRef xs As Double, ByRef ys As Double)

        Dim L0 As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim N1 As Double
        Dim N2 As Double

        lambdac = lambda0

        ALG0021(Phi1, a, e, N1)

        ALG0021(Phi2, a, e, N2)

        ALG0001(Phi1, e, L1)

        ALG0001(Phi2, e, L2)

        n = Math.Log(N2 * Math.Cos(Phi2) / (N1 * Math.Cos(Phi1))) / (L1 - L2)

        c = N1 * Math.Cos(Phi1) / n * Math.Exp(n * L1)

        ' At the pole L0 is unbounded and exp(-n·L0) tends to 0, so the pole image is set to (x0,
        ' y0) directly.
        If Math.Abs(Phi0 - Math.PI / 2) < 0.000001 Then

            xs = x0
            ys = y0

        Else
            ALG0001(Phi0, e, L0)
            xs = x0
            ys = y0 + c * Math.Exp(-n * L0)

        End If
    End Sub

End Class
End Namespace
