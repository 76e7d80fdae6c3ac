Public Module CubeWGS84Defs
    Public Const AsseMaggioreWGS As Double = 6378137 'Ellissoide WGS84, Semiasse maggiore dell’ellisse-base,vedi istitutoaltimetrico.it
    ''' <summary>
    ''' Semi-minor axis b = a(1 - f) with flattening f = 1/298.257223563, about 6356752.314 m.
    ''' </summary>
    Public Const AsseMinoreWGS As Double = AsseMaggioreWGS - 1 / 298.257223563 * AsseMaggioreWGS
    ''' <summary>
    ''' Squared eccentricity e² = (a² - b²)/a², about 0.00669438, not e itself.
    ''' </summary>
    Public Const eWGS As Double = (AsseMaggioreWGS * AsseMaggioreWGS - AsseMinoreWGS * AsseMinoreWGS) / (AsseMaggioreWGS * AsseMaggioreWGS) 'eccentricità al quadrato
End Module
