' What the drawing windows tell rito about themselves (rito.AvvioFinestreVariabili: HandleCAD2DUserAction, HandleCAD3DUserAction).

Public Enum CAD2DUserActionEventId
    uaeidFormCreated
    uaeidCloseForm
    uaeidFormClosed
End Enum

Public Delegate Sub CAD2DUserActionEvent(ByVal form As frm_CAD2D, ByVal id As CAD2DUserActionEventId, ByVal param As Object)

Public Enum CAD3DUserActionEventId
    uaeidFormCreated
    uaeidCloseForm
    uaeidFormClosed
End Enum

Public Delegate Sub CAD3DUserActionEvent(ByVal form As frm_CAD3D, ByVal id As CAD3DUserActionEventId, ByVal param As Object)

' The steps of the dynamic-text command at which a click in the plan is taken (frm_CAD2D).
Public Enum CAD_StatoPunto
    cspPuntoRettangolare = 4
End Enum
