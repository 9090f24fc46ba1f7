''' <summary>Refractive indices from the makers' published Sellmeier coefficients (wavelength in µm).</summary>
Friend Module Indices
    ''' <summary>n² = 1 + Σ Bᵢλ²/(λ² − Cᵢ)</summary>
    Public Function Sellmeier(ByVal lambda As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal b3 As Double,
                              ByVal c1 As Double, ByVal c2 As Double, ByVal c3 As Double) As Double
        Dim l2 = lambda * lambda
        Return Math.Sqrt(1 + b1 * l2 / (l2 - c1) + b2 * l2 / (l2 - c2) + b3 * l2 / (l2 - c3))
    End Function

    ''' <summary>Schott N-BK7.</summary>
    Public Function NBK7(ByVal lambda As Double) As Double
        Return Sellmeier(lambda, 1.03961212, 0.231792344, 1.01046945, 0.00600069867, 0.0200179144, 103.560653)
    End Function
End Module
