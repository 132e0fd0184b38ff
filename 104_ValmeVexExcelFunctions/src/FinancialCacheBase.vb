Option Explicit On
Option Strict On

Imports ValmeVex.Diagnostics

''' <summary>
''' Base cache for Financial Caches. Contains all the generic logic required by derived classes to implement the 
''' Caches specified by the methods required in <see cref="FinancialCacheBase`2"/> abstract class. Many of these
''' cache variants simply need to implement a type safe version of <see cref="AddEntry"/> and <see cref="GetEntry"/>.
''' e.g. 
''' If a particular cache wants to store a <see cref="Dictionary(Of TKey, TValue)"/> of Accounts under a <see cref="string"/> key
''' then it must extend <see cref="FinancialCacheBase`2"/> with key type <see cref="string"/> and value type 
''' <see cref="Dictionary(Of string, Account)"/> emulating the type safe methods AddEntry(ByVal key as string, ByRef entry as Dictionary(Of Account)) and
''' GetEntry(ByVal key as string, ByRef entry as Dictionary(Of string, Account)) in the derived class.
''' </summary>
''' <remarks></remarks>
Friend MustInherit Class FinancialCacheBase(Of TKey, TValue)
    ' Simple internal class to wrap the cache behavior and implement 
    ' A base caching behavior over which we implement logically different
    ' Caches using interfaces. This base supports subcaching and 
    ' Substrings of keys 
    ' Cache usage is tracked using a LRU queue.
    ' Protected entries are entries that cannot be automatically culled by the LRU.
    Private mhsetUsageQueue As List(Of TKey) 'List used as queue to track usage, least recently used first
    ''' <summary>
    ''' Keys in this set stay out of the usage queue, so ClearLRU never picks them;
    ''' ClearNonProtected keeps their entries.
    ''' </summary>
    Private mhsetProtectedKeys As HashSet(Of TKey)
    Private mdictCacheEntries As Dictionary(Of TKey, TValue)

    ''' <summary>
    ''' All three collections start empty, so a new cache has a Count of 0.
    ''' </summary>
    Protected Sub New()
        mhsetUsageQueue = New List(Of TKey)
        mhsetProtectedKeys = New HashSet(Of TKey)
        mdictCacheEntries = New Dictionary(Of TKey, TValue)
    End Sub

    ''' <summary>
    ''' Add a cache entry
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="entry"></param>
    ''' <remarks></remarks>
    Friend Sub AddEntry(key As TKey, ByRef entry As TValue)
        ' Dictionary.Add throws ArgumentException on a duplicate key, so an existing key must
        ' be deleted first. Because the throw comes before the queue update, a failed add
        ' leaves the queue unchanged.
        mdictCacheEntries.Add(key, entry)
        If Not mhsetProtectedKeys.Contains(key) AndAlso Not mhsetUsageQueue.Contains(key) Then mhsetUsageQueue.Add(key)
    End Sub

    ''' <summary>
    ''' Delete a cache entry.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Friend Sub DeleteEntry(key As TKey)
        ' Removing a key that is not stored does nothing, so this can be called for any key.
        mdictCacheEntries.Remove(key)
        If mhsetUsageQueue.Contains(key) Then mhsetUsageQueue.Remove(key)
        If mhsetProtectedKeys.Contains(key) Then mhsetProtectedKeys.Remove(key)
    End Sub

    ''' <summary>
    ''' Checks the storage and returns the value if present. If present then the key's usage is updated
    ''' by moving to the top of the LRU queue. (Usage update occurs only if item is present).
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="entry"></param>
    ''' <returns>True if item is present in cache, False otherwise.</returns>
    ''' <remarks></remarks>
    Friend Function GetEntry(key As TKey, ByRef entry As TValue) As Boolean

        Dim bIsCacheHit As Boolean

        ' The ByRef entry receives the type's default value on a miss, so callers should check
        ' the result before using it.
        bIsCacheHit = mdictCacheEntries.TryGetValue(key, entry)

        If bIsCacheHit Then
            'Cache Hit. Update Usage. Bump to top of usage queue
            If mhsetUsageQueue.Contains(key) Then
                ' Removing and re-adding moves the key to the end the code treats as most
                ' recent. Protected keys are not in the queue, so a hit on one does not put it
                ' back into LRU tracking.
                mhsetUsageQueue.Remove(key)
                mhsetUsageQueue.Add(key)
            End If
        End If

        Return bIsCacheHit


    End Function

    ''' <summary>
    ''' If present, finds the LRU entry and deletes it. Only one entry is deleted at a time.
    ''' This url has information on internals of LRU cache
    ''' http://www.geeksforgeeks.org/lru-cache-implementation/ (last accessed 13/02/2013).
    ''' </summary>
    ''' <returns>True if an entry was deleted, False otherwise</returns>
    ''' <remarks></remarks>
    Friend Function ClearLRU() As Boolean
        'Find LRU entry. The rear of the queue
        'Thread safety: not an issue here since this class is protected and has no reference to anything external.
        'If needing to add MT functionality, then add locks, not here, but at the next layer of wrapping.
        Dim bDeletedEntry As Boolean = False

        If mhsetUsageQueue.Count > 0 Then
            ' The first key in the queue is the least recently used one.
            Dim deleteKey As TKey
            'Delete LRU
            deleteKey = mhsetUsageQueue(0)
            mdictCacheEntries.Remove(deleteKey)
            mhsetUsageQueue.Remove(deleteKey)
            bDeletedEntry = True

            ' When the last queued key goes and no keys are protected, the queue and the
            ' dictionary are both replaced with new empty instances.
            If mhsetUsageQueue.Count = 0 AndAlso mhsetProtectedKeys.Count = 0 Then
                mhsetUsageQueue.Clear()
                mhsetUsageQueue = Nothing
                mhsetUsageQueue = New List(Of TKey)
                mdictCacheEntries.Clear()
                mdictCacheEntries = Nothing
                mdictCacheEntries = New Dictionary(Of TKey, TValue)
            End If
        End If

        Return bDeletedEntry

    End Function

    ''' <summary>
    ''' Completely clears the cache.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Clear()
        ' The cache is fully emptied, protections included, and each collection is replaced
        ' only if it held something.
        If mdictCacheEntries.Count > 0 Then
            mdictCacheEntries.Clear()
            mdictCacheEntries = Nothing
            mdictCacheEntries = New Dictionary(Of TKey, TValue)
        End If

        If mhsetProtectedKeys.Count > 0 Then
            mhsetProtectedKeys.Clear()
            mhsetProtectedKeys = Nothing
            mhsetProtectedKeys = New HashSet(Of TKey)
        End If

        If mhsetUsageQueue.Count > 0 Then
            mhsetUsageQueue.Clear()
            mhsetUsageQueue = Nothing
            mhsetUsageQueue = New List(Of TKey)
        End If
    End Sub

    ''' <summary>
    ''' Clear all non-protected entries
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ClearNonProtected() As Boolean

        ' Initialize flag
        Dim mvarIsEmptied As Boolean

        ' Preserve the protected entries
        Dim dictTempCache As New Dictionary(Of TKey, TValue)
        ' Protected entries are set aside before the clear and restored afterwards. Protected
        ' keys with no stored entry are skipped.
        Dim mvarKey As TKey
        For Each mvarKey In mhsetProtectedKeys
            If mdictCacheEntries.ContainsKey(mvarKey) Then
                dictTempCache.Add(mvarKey, mdictCacheEntries(mvarKey))
                mdictCacheEntries.Remove(mvarKey)
            End If
        Next

        ' Save as Emptied if anything is in the cache (i.e. the dictionary count is non-zero)
        If (mdictCacheEntries.Count > 0) Then
            'Clear All
            mdictCacheEntries.Clear()
            mdictCacheEntries = Nothing
            mdictCacheEntries = New Dictionary(Of TKey, TValue)

            mvarIsEmptied = True    ' Record that it has been Emptied
        End If

        ' The usage queue only ever holds non-protected keys, so it is emptied completely.
        If mhsetUsageQueue.Count > 0 Then
            mhsetUsageQueue.Clear()
            mhsetUsageQueue = Nothing
            mhsetUsageQueue = New List(Of TKey)
        End If

        ' Add the protected entries back into the cache
        For Each mvarKey In mhsetProtectedKeys
            ' Restored entries are not re-queued, so they stay outside LRU eviction until
            ' RemoveDeletionProtections runs.
            If dictTempCache.ContainsKey(mvarKey) Then
                mdictCacheEntries.Add(mvarKey, dictTempCache(mvarKey))
            End If
        Next

        ' return the Emptied status
        Return mvarIsEmptied

    End Function

    ''' <summary>
    ''' Marks a key as protected by removing it from the LRU queue and putting 
    ''' it in a set of protected keys.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Friend Sub ProtectFromDeletion(key As TKey)
        ' A key can be protected even before it has an entry in the cache.
        mhsetProtectedKeys.Add(key)
        mhsetUsageQueue.Remove(key)
    End Sub

    ''' <summary>
    ''' Empties the set of protected entries and returns the keys back to the LRU queue
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub RemoveDeletionProtections()
        ' Released keys are appended to the usage queue, so they are evicted only after the
        ' keys already queued.
        For Each vKey As TKey In mhsetProtectedKeys
            mhsetUsageQueue.Add(vKey)
        Next
        mhsetProtectedKeys.Clear()
    End Sub

    ''' <summary>
    ''' Count of items in the cache. (Does not reflect size of the items and hence is a weak estimate of size)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property Count As Integer
        Get
            ' Only keys in the usage queue are counted, so protected entries are excluded. For
            ' example, 5 entries with 2 protected gives a Count of 3.
            Return mhsetUsageQueue.Count
        End Get
    End Property

End Class
