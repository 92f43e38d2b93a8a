Imports System.Text.RegularExpressions
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.FileIOUpdaterItem
Partial Public Class FileIOUpdater
    'use each upgrade listed below based on the .KEY version, as they are loaded in increasing order
    Public Shared Property FileIOUpdaterList As New List(Of FileIOUpdaterItem)

    Public Shared Sub StackListUpdate()

        ' Clearing first lets this be called again without every step being added a second time.
        FileIOUpdaterList.Clear()
        ' Keep entries in increasing ID order. Each step compares against the version left by the
        ' steps before it.
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5262, AddressOf StackFileIO5262, 5313))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5297, AddressOf StackFileIO5297, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5301, AddressOf StackFileIO5301, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5479, AddressOf StackFileIO5479, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5488, AddressOf StackFileIO5488, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5490, AddressOf StackFileIO5490, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5491, AddressOf StackFileIO5491, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5505, AddressOf StackFileIO5505, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5508, AddressOf StackFileIO5508, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5533, AddressOf StackFileIO5533, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5549, AddressOf StackFileIO5549, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5553, AddressOf StackFileIO5553, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5554, AddressOf StackFileIO5554, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5557, AddressOf StackFileIO5557, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5584, AddressOf StackFileIO5584, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5596, AddressOf StackFileIO5596, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5606, AddressOf StackFileIO5606, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5607, AddressOf StackFileIO5607, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5608, AddressOf StackFileIO5608, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5614, AddressOf StackFileIO5614, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5615, AddressOf StackFileIO5615, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5623, AddressOf StackFileIO5623, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5635, AddressOf StackFileIO5635, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5644, AddressOf StackFileIO5644, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5647, AddressOf StackFileIO5647, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5674, AddressOf StackFileIO5674, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5683, AddressOf StackFileIO5683, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5684, AddressOf StackFileIO5684, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5689, AddressOf StackFileIO5689, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5692, AddressOf StackFileIO5692, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5705, AddressOf StackFileIO5705, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5713, AddressOf StackFileIO5713, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5715, AddressOf StackFileIO5715, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5717, AddressOf StackFileIO5717, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5718, AddressOf StackFileIO5718, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5734, AddressOf StackFIleIO5734, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5741, AddressOf StackFIleIO5741, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5742, AddressOf StackFIleIO5742, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5745, AddressOf StackFileIO5745, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5752, AddressOf StackFileIO5752, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(5757, AddressOf StackFileIO5757, Nothing))

    End Sub
    ''' <summary>
    ''' Holds the version the document has reached so far. UpdateFileIO resets it from the file
    ''' before each run.
    ''' </summary>
    Private Shared Property DocumentVersion As String = Valretro_ApplicationInfo.AppInfo.CurrentVersion 'stores the highest applied version


    'elements updater for each elements change
    Public Shared Sub UpdateFileIO()
        ' GProgVerNum takes priority over VersionNum. A file with neither key is treated as the
        ' current version, so any step whose ID is at or below that number is skipped.
        If FileIODictionary.ContainsKey("GProgVerNum") Then
            ' Dots are stripped so the stored version compares as a single number against the step
            ' IDs. For example, "5.4.79" becomes "5479".
            DocumentVersion = FileIODictionary("GProgVerNum").Replace(".", "")
        ElseIf FileIODictionary.ContainsKey("VersionNum") Then
            DocumentVersion = FileIODictionary("VersionNum").Replace(".", "") 'for init set file.  Can delete once all vertical stiffeners converted to make keys shorter
        Else
            DocumentVersion = Valretro_ApplicationInfo.AppInfo.CurrentVersion
        End If

        For Each FIOupdater In FileIOUpdaterList
            ' Reset for every step, so the batch check below only reacts to this step.
            Dim documentUpdated As Boolean = False
            If DocumentVersion < FIOupdater.NewVersionID Then
                FIOupdater.Updater.Invoke()
                ' After a step runs, the document takes that step's revised ID. Later steps whose
                ' ID is not above it are skipped.
                DocumentVersion = FIOupdater.RevisedVersionID
                documentUpdated = True
            End If

            'use to make sure that the version is correct and fix keys & values that might have been slightly off due to coding errors.
            If documentUpdated = False AndAlso DocumentVersion = FIOupdater.NewVersionID AndAlso WPFBatchFolders.BatchFileIOUpdater Then
                FIOupdater.Updater.Invoke() 'update anyway, just in case we need to fix something while batch updating.
            End If
        Next
    End Sub
    ''' <summary>
    ''' Searches for the old key and returns the value if found.  Assumes that the old keys are already removed 'don't assume that it is of type string.  Let caller convert type.
    ''' </summary>
    ''' <param name="oldKey">old key to search</param>
    ''' <param name="defaultValue">value to return if the key is note found</param>
    ''' <returns>the string value stored in a key</returns>
    Private Shared Function FindKeyValue(ByVal oldKey As String, ByVal defaultValue As String) As String
        ' Returns defaultValue when no key matches. When the key exists, the stored value is
        ' returned unchanged and the caller converts it.
        Dim oldValue As String = If(FileIODictionary.Any(Function(kvp) Regex.IsMatch(kvp.Key, oldKey)),
                                  FileIODictionary.First(Function(kvp) Regex.IsMatch(kvp.Key, oldKey)).Value, defaultValue)
        Return oldValue
    End Function
    ''' <summary>
    ''' Use Regex on keys (can just be a string as well) to replace any key that matches the regular expression or the oldkey in dictionary.  Handles adding iterators to oldkey
    ''' </summary>
    ''' <param name="oldKey">key prefix to search and calculate the new key if used with iterator</param>
    ''' <param name="replaceKey">new key prefix to replace on all keys found with matching oldkey</param>
    ''' <param name="removeOldKeys">With true, will remove all oldkeys that match; otherwise, will keep the oldkeys in the dictionary.</param>
    ''' <remarks> can have iterator (number) within oldkey.  Iterator is preserved in the new key if used.  replaceKey represents the new key and uses the same number of iterators as the oldkey
    ''' Example of changing SgP-sw-?-?-? to SgP-sw-?-?-? Except that P is a number whatever number it is is preserved in the change. </remarks>
    Private Shared Sub ReplaceKeys(ByVal oldKey As String, ByVal replaceKey As String, Optional ByVal removeOldKeys As Boolean = True)
        Dim oldkeylist As New List(Of String)
        Dim newKeyValueList As New Dictionary(Of String, String)
        ' Matches are gathered first and written after the loop, so the dictionary is not changed
        ' while it is being enumerated.
        For Each keyedvalue In FileIODictionary.Where(Function(kvp) Regex.IsMatch(kvp.Key, oldKey))
            oldkeylist.Add(keyedvalue.Key)
            ' The new key comes from a regex replacement, so replaceKey can use group references
            ' such as $1 to carry numbers from the old key.
            Dim newKey As String = System.Text.RegularExpressions.Regex.Replace(keyedvalue.Key, oldKey, replaceKey)
            ' If two old keys map to the same new key, the last one read wins.
            newKeyValueList(newKey) = keyedvalue.Value
        Next
        'this is done here so that it protects from infinite circularity should the new key also match the old key expression
        If removeOldKeys Then
            For Each FIOkey As String In oldkeylist
                FileIODictionary.Remove(FIOkey)
            Next
        End If

        'adding new keys
        For Each FIOkey As String In newKeyValueList.Keys
            FileIODictionary(FIOkey) = newKeyValueList(FIOkey)
        Next
    End Sub
    ''' <summary>
    ''' Change singular value from old to new value without changing keys.
    ''' </summary>
    ''' <param name="key">Key to change value</param>
    ''' <param name="checkValue">only act upon value is this</param>
    ''' <param name="newValue">new value to change to</param>
    Private Shared Sub ReplaceValue(ByVal key As String, ByVal checkValue As String, ByVal newValue As String)
        ' Does nothing when the key is missing or holds any value other than checkValue.
        If FileIODictionary.ContainsKey(key) AndAlso FileIODictionary(key) = checkValue Then
            FileIODictionary(key) = newValue
        End If
    End Sub
    ''' <summary>
    ''' Change singular value from old to new value without changing keys.
    ''' </summary>
    ''' <param name="oldKeys">regular expression form of old keys</param>
    ''' <param name="checkValue">only act upon value is this</param>
    ''' <param name="newValue">new value to change to</param>
    Private Shared Sub ReplaceValues(ByVal oldKeys As String, ByVal checkValue As String, ByVal newValue As String)
        ' oldKeys is an unanchored regex, so it matches any key containing the pattern unless ^
        ' and $ are used. ToList captures the matches before any value is written.
        Dim matchedkeys = (From kvp In FileIODictionary Where Regex.IsMatch(kvp.Key, oldKeys) AndAlso kvp.Value = checkValue).ToList
        For Each item In matchedkeys
            FileIODictionary(item.Key) = newValue
        Next
    End Sub
    Private Shared Sub ChangeYesNoToTrueFalse(ByVal oldKey As String)
        Dim matchedKVP = (From kvp In FileIODictionary Where Regex.IsMatch(kvp.Key, oldKey))
        Dim writelist As New Dictionary(Of String, String)
        For Each Item In matchedKVP
            ' Comparison ignores case. Anything other than yes or true becomes "False", including
            ' empty or unrecognised values.
            Dim TFstring As String = FileIODictionary(Item.Key).ToLower
            If TFstring = "no" OrElse TFstring = "false" Then
                writelist(Item.Key) = "False"
            ElseIf TFstring = "yes" OrElse TFstring = "true" Then
                writelist(Item.Key) = "True"
            Else
                writelist(Item.Key) = "False"
            End If
        Next
        For Each Item In writelist
            FileIODictionary(Item.Key) = Item.Value
        Next
    End Sub
    Private Shared Sub ConvertFeetToInch(ByVal oldKey As String)
        Dim reachwritelist As New Dictionary(Of String, String)
        For Each Reachkey In FileIODictionary.Where(Function(kvp) Regex.IsMatch(kvp.Key, oldKey))
            ' Val reads the leading number and gives 0 when there is none. For example, "2.5"
            ' becomes "30" and "10 ft" becomes "120". Each call multiplies again, so running it
            ' twice on the same value gives feet times 144.
            reachwritelist(Reachkey.Key) = (Val(FileIODictionary(Reachkey.Key)) * 12).ToString
        Next
        For Each keyedvalue In reachwritelist
            FileIODictionary(keyedvalue.Key) = keyedvalue.Value
        Next
    End Sub
    ''' <summary>
    ''' add a new key prefix with new prefix where at least one key is defined with matching oldkey and none with new key (search and define new key).  Handles interators in oldkeys
    ''' </summary>
    ''' <param name="oldKey">key prefix for search when not defined</param>
    ''' <param name="replaceKey">new key</param>
    ''' <param name="value">new value for new key</param>
    ''' <remarks>can make only one new key.  Will not over write and will not set a new key iterator.  Regex.replace can handle keys with iterators.  Thus, the new key can not have an iterator and can only define one new key from all the oldkeys</remarks>
    Private Shared Sub NewKeyFromOldKeys(oldKey As String, replaceKey As String, ByVal value As String)
        Dim NewKeyValue As New Dictionary(Of String, String)
        For Each keyedvalue In FileIODictionary.Where(Function(kvp) Regex.IsMatch(kvp.Key, oldKey))
            Dim newKey As String = Regex.Replace(keyedvalue.Key, oldKey, replaceKey)
            ' An existing new key is never overwritten. When several old keys map to the same new
            ' key, the last one read sets the value.
            If Not FileIODictionary.ContainsKey(newKey) Then
                NewKeyValue(newKey) = value 'overwrite every time once is not defined or might have that would have created a circular condition.  only valid for one new value define
            End If
        Next
        For Each keyedvalue In NewKeyValue
            FileIODictionary(keyedvalue.Key) = keyedvalue.Value
        Next
    End Sub
    ''' <summary>
    ''' add a new key prefix with new prefix where at least one key is defined with matching old key and none with new key (search and define new key).  Handles interators in oldkeys and value can be modified
    ''' </summary>
    ''' <param name="oldKey">key prefix for search when not defined</param>
    ''' <param name="replaceKey">new key</param>
    ''' <param name="newValue">function to provide the new value value for new key based on the old value</param>
    ''' <remarks>can make only one new key.  Will not over write and will not set a new key iterator.  Regex.replace can handle keys with iterators.  Thus, the new key can not have an iterator and can only define one new key from all the oldkeys</remarks>
    Private Shared Sub NewKeyFromOldKeys(oldKey As String, replaceKey As String, ByVal newValue As NewValueDelegate)
        Dim NewKeyValue As New Dictionary(Of String, String)
        For Each keyedvalue In FileIODictionary.Where(Function(kvp) Regex.IsMatch(kvp.Key, oldKey))
            Dim newKey As String = Regex.Replace(keyedvalue.Key, oldKey, replaceKey)
            If Not FileIODictionary.ContainsKey(newKey) Then
                NewKeyValue(newKey) = newValue.Invoke(keyedvalue.Value) 'overwrite every time once is not defined or might have that would have created a circular condition.  only valid for one new value defined.  Old value is the base string value that might be converted
            End If
        Next
        For Each keyedvalue In NewKeyValue
            FileIODictionary(keyedvalue.Key) = keyedvalue.Value
        Next
    End Sub
    ''' <summary>
    ''' Modify a key's value using a function and the old value.  Only affects the values.  Does not change the keys.  (use to change the key instead of the value)
    ''' </summary>
    ''' <param name="oldKey">key prefix for search when not defined</param>
    Private Shared Sub NewValueFromOldValue(oldKey As String, ByVal newValue As NewValueDelegate)
        ' ToList takes a copy so values can be rewritten while looping.
        Dim FoundKVP = (From kvp In FileIODictionary Where Regex.IsMatch(kvp.Key, oldKey)).ToList
        For Each keyedvalue In FoundKVP
            FileIODictionary(keyedvalue.Key) = newValue.Invoke(keyedvalue.Value)
        Next
    End Sub
    ''' <summary>
    ''' Copies each matching key to a key whose number is one lower. The old key stays and an
    ''' existing target key is never overwritten. placeToChange, replacePrefix and replacePostfix
    ''' are replacement patterns applied to the full key: the first extracts the number, the other
    ''' two rebuild the text around it.
    ''' </summary>
    Private Shared Sub ReduceKeyByOne(ByVal oldKey As String, ByVal placeToChange As String, ByVal replacePrefix As String, ByVal replacePostfix As String)
        Dim writelist As New Dictionary(Of String, String)
        For Each matchedKVP In FileIODictionary.Where(Function(kvp) Regex.IsMatch(kvp.Key, oldKey))
            Dim originalnumber As String = Regex.Replace(matchedKVP.Key, oldKey, placeToChange)
            ' Val("3") - 1 gives 2. A number of 0 produces -1, and a non-numeric part is read as 0
            ' and also gives -1.
            Dim newnumber As Double = Val(originalnumber) - 1
            ' The new key is prefix, then the decremented number, then postfix. For example, a
            ' prefix of "A", number 2 and postfix "B" give "A2B".
            Dim newkey As String = Regex.Replace(matchedKVP.Key, oldKey, replacePrefix) & newnumber.ToString &
                Regex.Replace(matchedKVP.Key, oldKey, replacePostfix)
            If Not FileIODictionary.ContainsKey(newkey) Then
                writelist(newkey) = matchedKVP.Value
            End If
        Next
        For Each keyedvalue In writelist
            FileIODictionary(keyedvalue.Key) = keyedvalue.Value
        Next
    End Sub

    ''' <summary>
    ''' Returns the key value if found or returns the default value if not found
    ''' </summary>
    ''' <param name="key">key to find the value of</param>
    ''' <param name="defaultValue">backup to return if not found</param>
    ''' <returns>the value in dictionary using the key as the lookup</returns>
    Private Shared Function GetValue(ByVal key As String, ByVal defaultValue As String) As String
        ' The stored value is returned as text and the caller converts it.
        Return If(FileIODictionary.ContainsKey(key), FileIODictionary(key), defaultValue)
    End Function
    ''' <summary>
    ''' returns the double value of the key and default value, or 0.0 if the value does not exist 
    ''' </summary>
    ''' <param name="key">key to lookp with value</param>
    ''' <param name="defaultValue">value to return if the key has not been found</param>
    ''' <returns>returns the double value of the key or the default if key is not found.  empty or cannot be converted to double will return 0 as well</returns>
    Private Shared Function GetValue(ByVal key As String, ByVal defaultValue As Double) As Double
        ' Both a found value and the default pass through Val, so empty or non-numeric text gives
        ' 0.
        Return Val(If(FileIODictionary.ContainsKey(key), FileIODictionary(key), defaultValue))
    End Function
    ''' <summary>
    ''' returns the int value of the key and default value, or 0 if the value does not exist 
    ''' </summary>
    ''' <param name="key">key to lookp with value</param>
    ''' <param name="defaultValue">value to return if the key has not been found</param>
    ''' <returns>returns the int value of the key.  empty or cannot be converted to int will return 0.  (removes the decimal after conversion to double)</returns>
    Private Shared Function GetValue(ByVal key As String, ByVal defaultValue As Integer) As Integer
        ' Int rounds down rather than toward zero, so 3.7 gives 3 and -3.7 gives -4.
        Return Int(If(FileIODictionary.ContainsKey(key), FileIODictionary(key), defaultValue))
    End Function

    Private Shared Function GetValue(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        ' The stored text is converted to Boolean for the comparison. Values written as "True" or
        ' "False" convert directly, so yes/no values need ChangeYesNoToTrueFalse first.
        Return If(FileIODictionary.ContainsKey(key), FileIODictionary(key), defaultValue) = True
    End Function

    Private Shared Sub RemoveKeysMatchingPattern(pattern As String)
        ' The pattern is an unanchored regex, so any key that contains a match is removed. Anchor
        ' with ^ and $ to remove only whole-key matches.
        Dim keyMatcher As New Regex(pattern)
        ' Find all keys matching the pattern
        Dim matchingKeys = (From key In FileIODictionary.Keys Where keyMatcher.IsMatch(key)).ToList
        ' Remove the matching keys from the dictionary
        For Each key As String In matchingKeys
            FileIODictionary.Remove(key)
        Next
    End Sub
End Class
