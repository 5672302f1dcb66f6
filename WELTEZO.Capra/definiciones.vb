''' <summary>
''' Unit, intensity and vulnerability-method codes stored as Integer. Every enum has Empty = 0, the
''' value an unassigned variable takes. The explicit numbers keep each member's integer fixed even
''' if members are reordered.
''' </summary>
Public Enum TipoUnidad As Integer
    Empty = 0
    Acceleration_of_Gravity = 1
    Gal = 2
    m_s2 = 3
    m_s = 4
    Km_h = 5
    m = 6
    cm = 7
    Pa = 8
    Psi = 9
    Dimensionless = 10


End Enum


''' <summary>
''' Values 1 to 15 are contiguous; the blank lines do not skip numbers.
''' </summary>
Public Enum TipoIntensidad As Integer
    Empty = 0
    Peak_ground_acceleration_PGA = 1
    Peak_ground_velocity_PGV = 2
    Peak_ground_displacement_PGD = 3
    Inelastic_spectral_acceleration_Sa = 4
    Inelastic_spectral_displacement_Sd = 5
    Elastic_spectral_acceleration_Sa = 6
    Elastic_spectral_displacement_Sd = 7
    Drift = 8
    Water_Depth = 9
    Thickness = 10

    Unsafety_Factor = 11
    Dynamic_pressure = 12
    Probability = 13

    Macroseismic_Intensity = 14
    Gust_speed = 15
End Enum
''' <summary>
''' Members run from 0 to 11 with no gaps.
''' </summary>
Public Enum TipoMetodoVul As Integer
    Empty = 0
    Capacity = 1
    Fragility = 2
    Damage = 3
    Vulnerability_1 = 4
    Vulnerability_2 = 5
    By_points = 6
    Generic = 7
    Flood = 8
    Wind = 9
    Deaths_EQ = 10
    Deaths = 11
End Enum
