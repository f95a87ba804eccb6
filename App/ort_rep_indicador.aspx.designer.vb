Option Strict On
Option Explicit On

Partial Public Class forms_ort_rep_indicador

    '''<summary>
    '''img_logoSamm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_logoSamm As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''img_sammWeb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_sammWeb As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''hyp_logoSamm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hyp_logoSamm As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lbl_reportePublico control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_reportePublico As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''link_reportePublico control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents link_reportePublico As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lbl_ot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_ot As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hyp_ot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hyp_ot As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lbl_cmmOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_cmmOT As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ort_firmarReporte1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ort_firmarReporte1 As Global.samm_componentes.controles_ort_ort_firmarReporte

    '''<summary>
    '''evaluacionOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents evaluacionOT As Global.samm_componentes.controles_doc_inc_evaluaciones

    '''<summary>
    '''Firma1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Firma1 As Global.samm_componentes.servicios_reporte_Firma

    '''<summary>
    '''popup1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents popup1 As Global.samm_controles.controles_general_popup

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(MyBase.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return CType(MyBase.Context.ApplicationInstance, Global.System.Web.HttpApplication)
        End Get
    End Property
End Class
