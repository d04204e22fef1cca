' Reprojects a source image onto square cube faces in a target bitmap, reading the source as an
' equirectangular sphere, a flat plane or a fisheye picture. loadImageSource and loadImageTarget
' lock both bitmaps and set up the byte buffers that every mapping method shares, and the locks
' stay held until releaseSource and releaseTarget. Each map call fills one face, sz pixels square,
' placed x0 pixels into the target and turned by angX0 about the vertical axis, with rows handled
' in parallel. The sphere and planar methods add several samples per pixel into a Short
' accumulator, which finishingPass averages into the target bytes. The fisheye methods write the
' target bytes directly, and releaseTarget copies the target bytes back into the bitmap.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Public Class clsCubemap

    ''' <summary>
    ''' Bytes per locked source row (the stride), which can be more than three times the width
    ''' because of row padding. Every source lookup uses row × byteWidthSource + 3 × column.
    ''' </summary>
    Private byteWidthSource As Integer
    Private rgbValuesSource As Byte()
    Private byteWidthTarget As Integer
    Private rgbValuesTarget As Byte()
    ''' <summary>
    ''' Per-channel sums of subsamples, with the same layout and length as rgbValuesTarget. Summing
    ''' more than 128 samples of value 255 (128 × 255 = 32640) goes past the Short range.
    ''' </summary>
    Private rgbValuesTargetTemp As Short()
    Private bmpDataSource As BitmapData = Nothing
    Private bmSource As Bitmap = Nothing
    Private bmpDataTarget As BitmapData = Nothing
    Private bmTarget As Bitmap = Nothing
    Private sourceWidth, sourceHeight As Integer

    Public fisheye As clsFisheyeCalibration
    ''' <summary>
    ''' Subsamples per target pixel along each axis. The default of 2 × 2 takes four samples, and
    ''' finishingPass divides by their product.
    ''' </summary>
    Public aliasingStepsY As Integer = 2
    Public aliasingStepsX As Integer = 2


    Public Function loadImageSource(ByVal bm As Bitmap) As Boolean

        Dim format As PixelFormat = PixelFormat.Format24bppRgb

        bmSource = bm

        ' The lock uses 24bpp whatever the bitmap's own format, so each pixel is three bytes. On
        ' success the lock stays held until releaseSource.
        bmpDataSource = bm.LockBits(New Rectangle(0, 0, bm.Width, bm.Height), ImageLockMode.ReadWrite, format)
        Try
            sourceWidth = bm.Width
            sourceHeight = bm.Height
            Dim ptr As IntPtr = bmpDataSource.Scan0
            Dim bytes As Integer = bmpDataSource.Stride * bm.Height
            ' ReDim(bytes) creates bytes + 1 elements, one more than Marshal.Copy fills.
            ReDim rgbValuesSource(bytes)

            byteWidthSource = bmpDataSource.Stride
            ' Copy the RGB values into the array.
            Marshal.Copy(ptr, rgbValuesSource, 0, bytes)

            Return True

        Catch ex As Exception
            ' Only this failure path unlocks here; after a successful load, releaseSource owns the
            ' unlock.
            showException(ex, "loadImageSource")
            bm.UnlockBits(bmpDataSource)
            Return False
        End Try

    End Function

    Public Function loadImageTarget(ByVal bm As Bitmap) As Boolean
        Dim format As PixelFormat = PixelFormat.Format24bppRgb

        bmTarget = bm

        clearMemory()
        ' WriteOnly means no pixels are read out, and the new arrays start at zero. Any byte that
        ' no mapping writes therefore comes out 0 after releaseTarget.
        bmpDataTarget = bm.LockBits(New Rectangle(0, 0, bm.Width, bm.Height), ImageLockMode.WriteOnly, format)
        Try
            Dim ptr As IntPtr = bmpDataTarget.Scan0
            Dim bytes As Integer = bmpDataTarget.Stride * bm.Height
            ' Both buffers are exactly stride × height long, so finishingPass can walk them index
            ' by index.
            ReDim rgbValuesTarget(bytes - 1)
            ReDim rgbValuesTargetTemp(bytes - 1)
            byteWidthTarget = bmpDataTarget.Stride

            Return True

        Catch ex As Exception
            showException(ex, "loadImageTarget")
            bm.UnlockBits(bmpDataTarget)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Samples an equirectangular source for a side face. Each subsample becomes a ray (pX, pY, 1)
    ''' on a plane one unit ahead, that ray is turned into longitude and latitude, and those angles
    ''' are scaled into source pixels.
    ''' </summary>
    Public Sub mapSphereToCube(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal widthAngle As Single, ByVal heightAngle As Single)

        ' Pixels per radian. For example, with a width of 2048 and widthAngle = 2π, mapFactorW is
        ' about 326.
        Dim mapFactorW = sourceWidth / (widthAngle), mapFactorH = sourceHeight / heightAngle

        Dim pixelScale = 1 / sz
        Dim aliasScale = 1 / aliasingStepsY
        Dim aliasScaleX = 1 / aliasingStepsX


        ' Iteration y writes only its own row span starting at rowStart, so parallel rows never
        ' touch the same element as long as x0 + sz fits in the row.
        Parallel.For(0, sz, Sub(y)
                                Dim mappedX As Integer, mappedY0 As Integer
                                Dim pX As Double

                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                For aliasStep As Integer = 0 To aliasingStepsY - 1

                                    For x As Integer = 0 To sz - 1
                                        For xx = 0 To aliasingStepsX - 1 Step 1
                                            ' pX runs from -1 up to just below 1. With sz = 512, x
                                            ' = 511 and xx = 1 of 2 steps, pX = 2 × (511.5 / 512 −
                                            ' 0.5) ≈ 0.998.
                                            pX = 2 * (CSng(x + aliasScaleX * xx) * pixelScale - 0.5)
                                            Dim pY0 = 2 * (CSng(y + aliasScale * aliasStep) * pixelScale - 0.5)


                                            ' atan(pX) covers ±π/4 across the face, so the face
                                            ' spans 90° of longitude centred on angX0.
                                            Dim newX = Math.Atan(pX) + angX0

                                            ' The latitude of the ray is measured against its
                                            ' horizontal length √(1 + pX²), not against the face
                                            ' plane.
                                            Dim newY = Math.Atan2(pY0, Math.Sqrt(1 + pX * pX))

                                            If (newX >= Math.PI) Then newX -= 2 * Math.PI  'wartości newX powinny być w przedziale <-Math.PI<--> Math.PI>, tu może się zdarzyć, że są poza tym przedziałem

                                            mappedX = Math.Floor(0.5 * sourceWidth - newX * mapFactorW)  'newX powinno być od -Math.PI do Math.PI tu*mapFactorW sprowadzamy np. do -1024 - 1024, przesuwamy o widthsource/2 := 1024 do 0-2048, pi := 3 128
                                            ' Latitude 0 lands on the middle row. With a height of
                                            ' 1024 and heightAngle = π, a latitude of π/4 lands on
                                            ' row 768.
                                            mappedY0 = Math.Floor(newY * mapFactorH + 0.5 * sourceHeight)


                                            ' A sample outside the source adds nothing, but
                                            ' finishingPass still divides by the full sample
                                            ' count, so such pixels come out darker.
                                            If (mappedY0 < 0) OrElse (mappedY0 >= sourceHeight) OrElse (mappedX < 0 Or mappedX >= sourceWidth) Then Continue For

                                            ' The three channel bytes are copied in memory order,
                                            ' and each byte is widened as it is added to the Short
                                            ' sums.
                                            rgbValuesTargetTemp(rowStart + 3 * x) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 1) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 1)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 2) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 2)

                                        Next

                                    Next

                                Next

                            End Sub)


    End Sub

    ''' <summary>
    ''' Samples an equirectangular source for a top or bottom face. Distance from the face centre
    ''' sets the angle from the pole, and direction from the centre sets longitude.
    ''' </summary>
    Public Sub mapSphereToCubePole(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal dir As Single, ByVal widthAngle As Single, ByVal heightAngle As Single)

        Dim mapFactorW = sourceWidth / (widthAngle), mapFactorH = sourceHeight / heightAngle

        Dim pixelScale = 1 / sz
        Dim aliasScale = 1 / aliasingStepsY
        Dim aliasScaleX = 1 / aliasingStepsX


        Parallel.For(0, sz, Sub(y)
                                Dim mappedX As Integer, mappedY0 As Integer

                                Dim pX As Double
                                Dim pY As Double
                                Dim pZ As Double

                                Dim newY As Double
                                Dim newZ As Double

                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                For aliasStep As Integer = 0 To aliasingStepsY - 1
                                    ' pY does not depend on x or xx, so it is computed once per
                                    ' sub-row.
                                    pY = 2 * (CSng(y + aliasScale * aliasStep) * pixelScale - 0.5)

                                    For x As Integer = 0 To sz - 1
                                        For xx = 0 To aliasingStepsX - 1 Step 1
                                            pX = 2 * (CSng(x + aliasScaleX * xx) * pixelScale - 0.5)
                                            pZ = 1 'projection plane for alias steps should be at z = 1

                                            ' At the face centre (r = 0) this gives −dir·π/2, the
                                            ' pole. At an edge midpoint (r = 1) it gives −dir·π/4,
                                            ' and at a corner (r = √2) it gives about −dir·0.615.
                                            ' With dir = 1 the latitudes are negative and map to
                                            ' upper source rows.
                                            newZ = dir * (-Math.PI / 2 + Math.Atan2(Math.Sqrt(pX * pX + pY * pY), pZ))

                                            ' dir also flips the direction of travel around the
                                            ' pole, so one pole face comes out mirrored relative
                                            ' to the other.
                                            newY = dir * Math.Atan2(pX, pY) + angX0

                                            If (newY >= Math.PI) Then newY -= 2 * Math.PI  'wartości newX powinny być w przedziale <-Math.PI<--> Math.PI>, tu może się zdarzyć, że są poza tym przedziałem

                                            mappedX = Math.Floor(-newY * mapFactorW + 0.5 * sourceWidth)  'newX powinno być od -Math.PI do Math.PI tu*mapFactorW sprowadzamy np. do -1024 - 1024, przesuwamy o widthsource/2 := 1024 do 0-2048, pi := 3 128
                                            mappedY0 = Math.Floor(newZ * mapFactorH + 0.5 * sourceHeight)


                                            If (mappedY0 >= sourceHeight) OrElse (mappedY0 < 0) Then Continue For
                                            If (mappedX < 0 OrElse mappedX >= sourceWidth) Then
                                                Continue For
                                            End If

                                            rgbValuesTargetTemp(rowStart + 3 * x) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 1) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 1)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 2) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 2)

                                        Next

                                    Next

                                Next

                            End Sub)


    End Sub

    ''' <summary>
    ''' Samples a flat source image for a side face, treating the source as a plane zValue pixels
    ''' from the viewer with its centre on the axis of angle 0.
    ''' </summary>
    Public Sub mapPlanarToCube(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal zValue As Single)

        ' mapFactorH here is 1/sz and normalises face pixels. pi180 is the open limit on |newX|
        ' that keeps Math.Tan finite below.
        Dim mapFactorH = CSng(1 / sz), pi180 = 1.5707177909053511

        Dim aliasScale = 1 / aliasingStepsY
        Dim aliasScaleX = 1 / aliasingStepsX


        Parallel.For(0, sz, Sub(y)
                                Dim mappedX As Integer,
                                    mappedY0 As Integer

                                Dim pX As Single,
                                    pY As Single,
                                    pZ As Single

                                Dim newX As Single,
                                    newY As Single

                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                For aliasStep As Integer = 0 To aliasingStepsY - 1

                                    For x As Integer = 0 To sz - 1 Step 1

                                        For xx = 0 To aliasingStepsX - 1 Step 1

                                            pX = 2 * (CSng(x + aliasScaleX * xx) * mapFactorH - 0.5F)
                                            pY = 2 * (CSng(y + aliasScale * aliasStep) * mapFactorH - 0.5F)
                                            pZ = 1

                                            newX = Math.Atan2(pX, pZ) + angX0
                                            ' A sample is dropped when its angle reaches ±pi180
                                            ' after adding angX0. This removes rays nearly
                                            ' parallel to the plane.
                                            If newX <= -pi180 Or newX >= pi180 Then Continue For

                                            newY = Math.Atan2(pY, Math.Sqrt(pX * pX + pZ * pZ))

                                            ' Assigning to Integer rounds to the nearest value,
                                            ' with ties to even, instead of using Math.Floor as
                                            ' the sphere methods do. For example, with zValue =
                                            ' 1000, width 2000 and newX = π/4, mappedX = −1000 +
                                            ' 1000 = 0.
                                            mappedX = -zValue * Math.Tan(newX) + 0.5 * sourceWidth
                                            ' The horizontal distance to the plane grows to zValue
                                            ' / cos(newX) at oblique angles, so the vertical
                                            ' offset is scaled by that larger distance.
                                            mappedY0 = zValue * Math.Tan(newY) / Math.Cos(newX) + 0.5 * sourceHeight


                                            If (mappedY0 < 0) OrElse (mappedY0 >= sourceHeight) OrElse (mappedX < 0 Or mappedX >= sourceWidth) Then Continue For

                                            rgbValuesTargetTemp(rowStart + 3 * x) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 1) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 1)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 2) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 2)

                                        Next

                                    Next

                                Next

                            End Sub)

    End Sub

    ''' <summary>
    ''' Pole-face version of the planar mapping. It uses the same pole angles as mapSphereToCubePole
    ''' and then projects onto the plane as mapPlanarToCube does.
    ''' </summary>
    Public Sub mapPlanarToCubePole(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal dir As Single, ByVal zValue As Single)

        Dim mapFactorH = CSng(1 / sz)

        Dim aliasScale = 1 / aliasingStepsY
        Dim aliasScaleX = 1 / aliasingStepsX


        Parallel.For(0, sz, Sub(y)

                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                Dim mappedX As Integer,
                                    mappedY0 As Integer

                                Dim pX As Single,
                                    pY As Single,
                                    pZ As Single

                                Dim newY As Single,
                                    newZ As Single

                                For aliasStep As Integer = 0 To aliasingStepsY - 1

                                    For x As Integer = 0 To sz - 1
                                        For xx = 0 To aliasingStepsX - 1
                                            pX = 2 * (CSng(x + aliasScaleX * xx) * mapFactorH - 0.5F)
                                            pY = 2 * (CSng(y + aliasScale * aliasStep) * mapFactorH - 0.5F)
                                            pZ = 1

                                            newZ = dir * (-Math.PI / 2 + Math.Atan2(Math.Sqrt(pX * pX + pY * pY), pZ))

                                            newY = dir * Math.Atan2(pX, pY) + angX0

                                            If (newY >= Math.PI) Then newY -= 2 * Math.PI

                                            ' Both angles must stay within ±1.57 so that Math.Tan
                                            ' and the division by Math.Cos remain finite.
                                            If newY > 1.57 Or newY < -1.57 Or newZ > 1.57 Or newZ < -1.57 Then Continue For

                                            mappedX = -zValue * Math.Tan(newY) + 0.5 * sourceWidth
                                            mappedY0 = zValue * Math.Tan(newZ) / Math.Cos(newY) + 0.5 * sourceHeight


                                            If (mappedY0 < 0) OrElse (mappedY0 >= sourceHeight) OrElse (mappedX < 0 Or mappedX >= sourceWidth) Then Continue For

                                            rgbValuesTargetTemp(rowStart + 3 * x) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 1) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 1)
                                            rgbValuesTargetTemp(rowStart + 3 * x + 2) += rgbValuesSource(mappedY0 * byteWidthSource + mappedX * 3 + 2)

                                        Next

                                    Next

                                Next

                            End Sub)


    End Sub


    ''' <summary>
    ''' Fills a side face from a fisheye source with one sample per pixel, writing rgbValuesTarget
    ''' directly. finishingPass rewrites every target byte from the accumulator, so running it after
    ''' this method replaces what this method wrote.
    ''' </summary>
    Public Sub mapFisheyeToCube(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal zValue As Single)

        Dim mapFactorH = CSng(1 / sz)


        Parallel.For(0, sz, Sub(y)
                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                Dim pX As Single,
                                    pY As Single,
                                    newX As Single

                                For x As Integer = 0 To sz - 1
                                    pX = 2 * (x * mapFactorH - 0.5F)
                                    pY = 2 * (y * mapFactorH - 0.5F)
                                    ' The longitude is negated relative to mapSphereToCube, which
                                    ' mirrors the face horizontally.
                                    Dim newY As Single = -(Math.Atan(pX) + angX0)

                                    newX = Math.Atan2(pY, Math.Sqrt(1 + pX * pX))
                                    ' tmp1 and tmp2 are the sideways and vertical parts of the
                                    ' unit view direction. The forward part is
                                    ' cos(newY)·cos(newX).
                                    Dim tmp1 As Single = Math.Sin(newY) * Math.Cos(newX)
                                    Dim tmp2 As Single = Math.Sin(newX)
                                    Dim azimuth As Single = Math.Atan2(tmp1, tmp2)

                                    ' cos(newX) is never negative for these latitudes, so the sign
                                    ' of cos(newY) alone marks rays behind the lens. Those rays
                                    ' get a fixed colour.
                                    If (Math.Cos(newY)) < 0 Then
                                        rgbValuesTarget(rowStart + 3 * x) = 100
                                        rgbValuesTarget(rowStart + 3 * x + 1) = 60
                                        rgbValuesTarget(rowStart + 3 * x + 2) = 200
                                    Else

                                        ' Adding 2π changes neither sin nor cos, so mappedX
                                        ' reduces to radius180 × tmp1 and mappedY to radius180 ×
                                        ' tmp2.
                                        If azimuth < 0 Then azimuth += 2 * Math.PI


                                        ' The distance from the image centre is radius180 ×
                                        ' sin(angle off axis). A straight-ahead ray lands at the
                                        ' centre, and a ray 90° off axis lands radius180 pixels
                                        ' out.
                                        Dim mappedX As Integer = fisheye.radius180 * Math.Sin(azimuth) * Math.Sqrt(tmp1 * tmp1 + tmp2 * tmp2) + 0.5 * sourceWidth
                                        Dim mappedY As Integer = fisheye.radius180 * Math.Cos(azimuth) * Math.Sqrt(tmp1 * tmp1 + tmp2 * tmp2) + 0.5 * sourceHeight

                                        ' Continue For skips to the next x and leaves this target
                                        ' pixel unchanged.
                                        If (mappedX < 0 OrElse mappedX >= sourceWidth) OrElse (mappedY < 0 OrElse mappedY >= sourceHeight) Then Continue For

                                        rgbValuesTarget(rowStart + 3 * x) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3)
                                        rgbValuesTarget(rowStart + 3 * x + 1) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 1)
                                        rgbValuesTarget(rowStart + 3 * x + 2) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 2)

                                    End If

                                Next

                            End Sub)


    End Sub

    ''' <summary>
    ''' Builds an equirectangular image, 2·sz wide and sz tall, from a fisheye source using the
    ''' radius from calibration. pointAngleY tilts the lens axis up or down before projecting.
    ''' </summary>
    Public Sub mapFisheyeToEquirectangular(ByVal sz As Integer, ByVal calibration As clsFisheyeCalibration, ByVal pointAngleY As Single)

        Dim start As Integer = 0.5 * sz

        Dim last As Integer = 1.5 * sz

        If pointAngleY <> 0 Or True Then
            start = 0
            last = 2 * sz
        End If


        Parallel.For(0, sz, Sub(y)
                                ' Rows map to latitudes from −π/2 at y = 0 up to just below π/2.
                                Dim angularY As Single = Math.PI * (CSng(y - 0.5 * sz) / sz)

                                Dim angularSinus As Single = Math.Sin(angularY)

                                Dim rowStart As Integer = y * byteWidthTarget
                                Dim tmp As Single

                                For x As Integer = start To last - 1

                                    ' Longitude runs from π to 3π across the columns. Column sz
                                    ' gives 2π, so with no tilt, column sz on the middle row maps
                                    ' to the fisheye centre.
                                    Dim angularX As Single = Math.PI * (x / CSng(sz) + 1)

                                    Dim tmpX1 As Single = Math.Sin(angularX) * Math.Cos(angularY)
                                    Dim tmpX2 As Single = Math.Cos(angularX) * Math.Cos(angularY)
                                    ' These two lines rotate the vertical and forward parts of the
                                    ' direction by pointAngleY about the sideways axis.
                                    tmp = angularSinus * Math.Cos(pointAngleY) + tmpX2 * Math.Sin(pointAngleY)
                                    tmpX2 = tmpX2 * Math.Cos(pointAngleY) - angularSinus * Math.Sin(pointAngleY)

                                    ' A negative forward part points behind the lens, and that
                                    ' pixel is left untouched. With no tilt, this skips columns
                                    ' below sz/2 and above 3sz/2.
                                    If tmpX2 < 0 Then Continue For

                                    Dim azimuth As Single = Math.Atan2(tmpX1, tmp)

                                    ' sin(acos(tmpX2)) equals √(1 − tmpX2²), the sine of the angle
                                    ' off the lens axis, which is the same radial rule as
                                    ' mapFisheyeToCube.
                                    Dim mappedX As Integer = calibration.radius180 * Math.Sin(azimuth) * Math.Sin(Math.Acos(tmpX2)) + 0.5 * sourceWidth
                                    Dim mappedY As Integer = calibration.radius180 * Math.Cos(azimuth) * Math.Sin(Math.Acos(tmpX2)) + 0.5 * sourceHeight

                                    If mappedX >= 0 And mappedY >= 0 And mappedX < sourceWidth And mappedY < sourceHeight Then
                                        rgbValuesTarget(rowStart + 3 * x) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3)
                                        rgbValuesTarget(rowStart + 3 * x + 1) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 1)
                                        rgbValuesTarget(rowStart + 3 * x + 2) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 2)
                                    End If

                                Next

                            End Sub)


    End Sub

    ''' <summary>
    ''' Fisheye version of the pole face. It uses the pole angle layout of mapSphereToCubePole with
    ''' the radial fisheye rule, and writes rgbValuesTarget directly with one sample per pixel.
    ''' </summary>
    Public Sub mapFisheyeToCubePole(ByVal x0 As Integer, sz As Integer, ByVal angX0 As Single, ByVal dir As Single, ByVal zValue As Single)

        Dim mapFactorXY = CSng(1 / sz)


        Parallel.For(0, sz, Sub(y)
                                Dim rowStart As Integer = y * byteWidthTarget + 3 * x0

                                Dim pX As Single,
                                    pY0 As Single

                                Dim newX As Single,
                                    newZ As Single,
                                    tmp1 As Single,
                                    tmp2 As Single

                                For x As Integer = 0 To sz - 1
                                    pX = 2 * (x * mapFactorXY - 0.5F)
                                    pY0 = 2 * (y * mapFactorXY - 0.5F)

                                    newX = dir * (-Math.PI / 2 + Math.Atan2(Math.Sqrt(pX * pX + pY0 * pY0), 1))

                                    ' The longitude is negated and offset by angX0 here, the
                                    ' reverse sign of mapSphereToCubePole for the same dir.
                                    newZ = -dir * Math.Atan2(pX, pY0) + angX0
                                    tmp1 = Math.Sin(newZ) * Math.Cos(newX)
                                    tmp2 = Math.Sin(newX)
                                    Dim azimuth As Single = Math.Atan2(tmp1, tmp2)
                                    If azimuth < 0 Then azimuth += 2 * Math.PI
                                    Dim mappedX As Integer = fisheye.radius180 * Math.Sin(azimuth) * Math.Sqrt(tmp1 * tmp1 + tmp2 * tmp2) + 0.5 * sourceWidth
                                    Dim mappedY As Integer = fisheye.radius180 * Math.Cos(azimuth) * Math.Sqrt(tmp1 * tmp1 + tmp2 * tmp2) + 0.5 * sourceHeight

                                    ' This method has no test for rays behind the lens; only the
                                    ' bounds test decides whether a pixel is written.
                                    If mappedX >= 0 And mappedY >= 0 And mappedX < sourceWidth And mappedY < sourceHeight Then
                                        rgbValuesTarget(rowStart + 3 * x) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3)
                                        rgbValuesTarget(rowStart + 3 * x + 1) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 1)
                                        rgbValuesTarget(rowStart + 3 * x + 2) = rgbValuesSource(mappedY * byteWidthSource + mappedX * 3 + 2)
                                    End If

                                Next

                            End Sub)


    End Sub

    ''' <summary>
    ''' Unlocks the source bitmap if it was locked.
    ''' </summary>
    Public Sub releaseSource()
        If Not bmpDataSource Is Nothing And Not bmSource Is Nothing Then
            Try
                bmSource.UnlockBits(bmpDataSource)
            Catch ex As Exception
                showException(ex, "releaseSource")
            End Try
            bmpDataSource = Nothing
        End If
        clearMemory()
    End Sub

    Public Sub releaseTarget()
        If Not bmpDataTarget Is Nothing Then
            ' Copies all stride × height target bytes into the locked bitmap, so any bytes the
            ' mappings skipped become zero in the image. bmTarget must still be the bitmap that
            ' was locked.
            Marshal.Copy(rgbValuesTarget, 0, bmpDataTarget.Scan0, rgbValuesTarget.GetUpperBound(0) + 1)
            bmTarget.UnlockBits(bmpDataTarget)
            bmpDataTarget = Nothing
        End If
        ' The buffer is shrunk to one element after its contents have been handed to the bitmap.
        ReDim rgbValuesTarget(0)

        clearMemory()
    End Sub

    ''' <summary>
    ''' Turns the accumulated sums into averages for the whole target buffer, including bytes
    ''' outside any face. The accumulator is not reset here; it starts at zero only when
    ''' loadImageTarget allocates it.
    ''' </summary>
    Friend Sub finishingPass()
        Dim ratio As Single = 1 / (aliasingStepsY * aliasingStepsX)
        ' Converting the Single to Byte rounds to the nearest value. For example, with 2 × 2 steps
        ' and sums of 255 + 255 + 255 + 0 = 765, the result is 765 × 0.25 = 191.25, which becomes
        ' 191.
        Parallel.For(0, rgbValuesTargetTemp.GetUpperBound(0) + 1, Sub(i) rgbValuesTarget(i) = rgbValuesTargetTemp(i) * ratio)

    End Sub

End Class
