Namespace GeoAddressLookup
    Partial Module GeocodeService

        ''' <summary>Where GetCachedAddress finds an address the cache does not hold.</summary>
        Public Enum LookupMode
            Parse
            Remote
        End Enum

        Partial Public Class GeocodeMatcher

            ''' <summary>Which geocoding provider a matcher asks; Automatic lets the address decide.</summary>
            Public Enum MatchLevel
                None
                Automatic
                Primary
                Secondary
            End Enum

            Public Enum DistanceUnit
                Kilometers
                Miles
            End Enum

        End Class

    End Module
End Namespace
