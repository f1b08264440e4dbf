''' <summary>
''' Handler signature that receives the sender and a Single value for a track mouse move.
''' </summary>
Public Delegate Sub TrackMouseMoveHandler(ByVal sender As Object, ByVal value As Single)
