''' <summary>
''' Plain data holder for one item: public fields only, with no methods or validation, so whichever
''' code creates an instance fills and reads the fields directly.
''' </summary>
Friend Class cObjectVO
    Public Multi_Objects_Added As Boolean
    Public Desc_Filled_Ind As Short
    ''' <summary>
    ''' Major_from through proj_version_to pair a from value with a to value as Short; nothing here
    ''' checks that from does not exceed to.
    ''' </summary>
    Public Major_from As Short
    Public major_to As Short
    Public minor_from As Short
    Public minor_to As Short
    Public release_from As Short
    Public release_to As Short
    Public build_from As Short
    Public build_to As Short
    Public proj_version_from As Short
    Public proj_version_to As Short
    ''' <summary>
    ''' Integer rather than Short like the version pairs, so values above 32767 fit.
    ''' </summary>
    Public Original_id As Integer
    Public Original_version As Integer
    ''' <summary>
    ''' String fields are not initialized and start as Nothing until assigned.
    ''' </summary>
    Public Action_type As String 'fill\free
    Public Attachments_fill_ref As Short
    Public Defect_complete_fill_ref As Short
    Public Defect_not_complete_fill_ref As Short
    Public Steps_fill_ref As Short
    Public CS1 As String
    Public CS2 As String
    Public CS3 As String
    Public CS4 As String
    Public CS5 As String
    Public CS6 As String
    Public CS7 As String
    ''' <summary>
    ''' CS8 and CS9 are Date while the other CS fields are String; an unset Date holds midnight, 1
    ''' January of year 1, not Nothing.
    ''' </summary>
    Public CS8 As Date
    Public CS9 As Date
    Public CS10 As String
    Public CS11 As String
    Public CS12 As String
    Public CS13 As String
    Public CS14 As String
    Public CS15 As String
    Public Approved_by As String
    Public Assigned_to As Integer
    Public Created_by As Integer
    ''' <summary>
    ''' Created_date and Updated_date are kept as String, unlike Due_date and Start_date, so callers
    ''' must convert between the two forms.
    ''' </summary>
    Public Created_date As String
    Public ID As Integer
    Public Obj_description As String
    Public obj_key As String
    Public obj_name As String
    Public obj_priority As String
    Public obj_status As String
    Public obj_type As String
    Public Obj_version As String
    Public Updated_by As Integer
    Public Updated_date As String
    Public Obj_category As String
    Public Due_date As Date
    Public lock_user As Short
    Public Project_id As Integer
    Public Obj_comment As String
    Public Obj_last_comment As String
    Public Parent_ID As Integer
    Public Parent_key As String
    Public Parent_name As String
    Public Obj_ver_release As Short
    Public Obj_ver_build As Short
    Public Parent_status As String
    Public Start_date As Date
    Public obj_Chart As String
    Public obj_DBChart As String
    Public obj_NetChart As String
    Public Version_label As String
    Public Effort_estimation As Double
    Public Obj_order As Short
    Public PF_Parent As Integer
    Public Notif_Parent As Integer
    Public Text_Color As Integer
    Public Is_Bold As Short
    Public pinEdit_Ind As Short
    Public Earned_value As Short

End Class
