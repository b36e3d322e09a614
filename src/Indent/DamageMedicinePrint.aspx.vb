Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>The print view of one damage entry, named by its serial (?Serial=).</summary>
Public Class Indent_DamageMedicinePrint
    Inherits System.Web.UI.Page
    Protected AmountDecimal, RateDecimal As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _genfun As New GenFunction
        _genfun.CheckSession()
        ' Val turns a missing or non-numeric Serial into 0, so such a request still reaches the
        ' query instead of failing on conversion.
        Dim _dt As DataTable = New IndentBLL().GetDamageItemItemDetails(Val(Request("Serial")))
        ' An empty result shows only the not-found block and returns before the hospital settings
        ' are read or any field is filled.
        If _dt.Rows.Count = 0 Then
            divEntry.Visible = False
            divNotFound.Visible = True
            Exit Sub
        End If
        Dim HDTO As HospitalDto = New HospitalBLL().Retrieve(New Criteria).ElementAtOrDefault(0)   'Hospital Settings
        ' A setting of 0 falls back to 2 amount places; for example, HospitalDecimal 0 gives 2,
        ' and 4 gives 4.
        AmountDecimal = IIf(HDTO.HospitalDecimal = 0, 2, HDTO.HospitalDecimal)
        ' A rate setting of 0 falls back to 3 places.
        RateDecimal = IIf(HDTO.Hon_Inventorydecimal = 0, 3, HDTO.Hon_Inventorydecimal)
        ' The header fields come from the first row only, while the repeater below binds every
        ' row.
        tdNo.InnerText = _dt.Rows(0).Item("dm_no")
        tdDate.InnerText = _dt.Rows(0).Item("dmd_date")
        tdOutlet.InnerText = _dt.Rows(0).Item("ou_name")
        tdDescription.InnerText = IIf(IsDBNull(_dt.Rows(0).Item("dmc_description")), "", _dt.Rows(0).Item("dmc_description"))
        ' Formats with AmountDecimal; 12.5 at 2 places gives 12.50.
        spnTotal.InnerText = FormatNumber(_dt.Rows(0).Item("totalamount"), AmountDecimal)
        RptrItems.DataSource = _dt
        RptrItems.DataBind()
    End Sub
End Class
