''' <summary>
''' An item shown in a design dialog's model tree (the input model, a marker or a field): it gives
''' its captions and the PropertyBag the grid edits, and tells the tree when a value changed.
''' </summary>
Friend Interface IiwDesignItem
  Event PropertyValueChanged(ByVal sender As IiwDesignItem)
  Sub RaiseEventPropertyValueChanged(ByVal sender As IiwDesignItem)
  ReadOnly Property PropertyBag() As PropertyBag
  Function TreeNodeCaption() As String
  Function PropertiesCaption() As String
  ''' <summary>
  ''' Builds the item's PropertyBag; called before the item is shown.
  ''' </summary>
  Function Init() As Boolean
End Interface
