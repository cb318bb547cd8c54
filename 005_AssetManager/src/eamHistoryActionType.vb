' The actions an eam history entry can record, from software_update to eam_deleted.
Imports belmemex.util
Imports System.Windows.Forms
Imports BelmemexEntity

Public Enum eamHistoryActionType
    software_update
    eam_added_to_eac
    eam_removed_from_eac
    eam_user_info_changed
    eam_linked_to_Segment
    eam_removed_from_Segment
    eam_deleted
End Enum
