''' <summary>
''' Horizontal and vertical seismic loads are separate collections.
''' </summary>
Public Interface IEQStandardBase
    Inherits IUserInput
    ''' <summary>
    ''' CodeDesc is settable here, while the three Description properties below are read-only, so
    ''' implementers supply their own text for them.
    ''' </summary>
    Property CodeDesc As String
    Property Code_Seismic As String
    Property Fac_Live As Units.Dimensionless
    Property Fac_Oper As Units.Dimensionless
    Property SeismicLoads As ClsMembJointLoad_Collection
    ReadOnly Property DescriptionShort As String
    ReadOnly Property DescriptionLong As String
    ReadOnly Property DescriptionBasis As String
    ReadOnly Property InputEcho() As ClsOutput_Collection
    ''' <summary>
    ''' Seismic is a string settable on its own, apart from Code_Seismic, and nothing in this
    ''' interface ties the two together.
    ''' </summary>
    Property Seismic As String
    Property SeismicLoadsVertical As ClsMembJointLoad_Collection

End Interface
