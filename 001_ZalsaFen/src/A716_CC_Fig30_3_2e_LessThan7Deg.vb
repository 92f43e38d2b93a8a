Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2e; Components and Cladding Design Wind Pressures for Enclosed Buildings with Hips &lt;=7 Deg</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2e_LessThan7Deg
    Inherits A716_CC_Fig30_3_2e

    Sub New()

        ' The base constructor has already run, so only the slope rule is replaced. The zones,
        ' reference, image and other criteria stay those of Fig 30.3-2E.
        Criteria.SlopeCriteria = {New ClsValueCriteria("<=", 7)}
        Dim w As List(Of String) = {" A hipped roof with Slope <7 Deg has been specified, but Fig 30.3-2E covers hipped roofs",
                                    "and it is only applicable 7 <Slope <= 20 Deg.  The values below are still based upon",
                                    " Fig 30.3-2E since it is the best criteria available in the ASCE 7 standard."}.ToList()
        Warnings.Add(" Fig 30.3-2E Hipped <7 Deg", w, True)

    End Sub

End Class
