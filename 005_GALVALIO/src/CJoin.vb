Option Strict Off
Option Explicit On
Friend Class CJoin
   '=========================================================================================='
   'Class     :  CJoin
   'Purpose   :  Represent a UI Join.  CJoin is the logical object to hold the left and right
   '                of the join.

   '    Class   -members     Left and Right tables
   '                         Left and Right Table IDs, not used to relate tables since each table instance
   '                             has a unique ID.  Needed to draw the join and the left right relationship.
   '                         Left and Right fields
   '                         Left and Right Field IDS, again needed to draw UI object representation of join.
   '                         Join Type

   '                        -property    PersistString    String property.
   '=========================================================================================='

   Public LeftTable As String
   Public RightTable As String
   Public LeftTableID As Integer
   Public RightTableId As Integer
   Public LeftField As String
   Public RightField As String
   Public LeftFieldID As Integer
   Public RightFieldID As Integer
   ''' <summary>
   ''' eJoinType starts at 1, so a join whose type was never set holds 0. That matches no case in
   ''' GetJoinKeyWord, whose Switch then returns Nothing.
   ''' </summary>
   Public JoinType As eJoinType

   Public Property PersistString() As String
      Get
      End Get
      Set(ByVal Value As String)
      End Set
   End Property

   ''' <summary>
   ''' eOuter covers both left and right joins. The side comes from the Polarity argument of
   ''' GetJoinKeyWord, not from this enum.
   ''' </summary>
   Enum eJoinType
      eInner = 1
      eOuter = 2
      eFullOuter = 3
      eCross = 4
   End Enum

End Class
