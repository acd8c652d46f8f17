Imports System.Text
Imports System.Collections


''' <summary>
''' Represents a collection of strings associated with a string keys (string keys are not neccessary identical). 
''' </summary>
''' <remarks>
''' For VB6 users gives the performance of VbCollection with the content expected in a Dictionary, 
''' ie a key associated with each value.
''' This class uses the generic dictionary with <see cref="String"/> key and <see cref="String"/> value to 
''' to accomplish these features.
''' </remarks>
Public Class StringDictionary

	Implements IEnumerable(Of String)


	' Collection class - a shared instance of an empty dictionary
	Shared _emptyDictionary As New Dictionary(Of String, String)

	' Instance variable
	Dim _dictionary As Dictionary(Of String, String)


	''' <summary>
	''' Creates a new collection instance.
	''' </summary>
	Public Sub New()

		' Point back to the shared instance
		_dictionary = _emptyDictionary

	End Sub
	''' <summary>
	''' Note the argument order: value first, key second. A duplicate or Nothing key makes
	''' Dictionary.Add throw.
	''' </summary>
	Public Sub Add(ByVal item As String, ByVal key As String)

		' Ensure that there is a unique dictionary for this instance
		If (_dictionary Is _emptyDictionary) Then
			' Every new instance shares one empty static dictionary until its first Add.
			' Writing into the shared one would change every empty instance.
			_dictionary = New Dictionary(Of String, String)
		End If

		_dictionary.Add(key, item)

	End Sub

	''' <summary>
	''' Enable use of a <c>For Each</c> loop to enumerate items in the collection
	''' </summary>
	Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of String) Implements System.Collections.Generic.IEnumerable(Of String).GetEnumerator

		' Enumerates values only, in the dictionary's order; keys are not exposed.
		Return CType(_dictionary.Values.GetEnumerator(), IEnumerator(Of String))

	End Function

	''' <summary>
	''' Gets the number of items currently in the collection.
	''' </summary>
	Public ReadOnly Property Count() As Integer
		Get
			Return _dictionary.Count()
		End Get
	End Property


	''' <summary>
	''' Gets the item with the specified key.
	''' </summary>
	Default ReadOnly Property Item(ByVal key As String) As String
		Get
			' A missing key throws KeyNotFoundException; use TryGetValue to avoid that.
			Return _dictionary(key)
		End Get
	End Property

	''' <summary>
	''' Gets the item with the specified key.
	''' </summary>
	''' <returns>True if the key exists.</returns>
	Public Function TryGetValue(ByVal key As String, ByRef value As String) As Boolean

		Return _dictionary.TryGetValue(key, value)

	End Function

	''' <summary>
	''' Checks to see whether an item with the specified key is in the collection.
	''' </summary>
	''' <returns>True if the key exists.</returns>
	Public Function ContainsKey(ByVal key As String) As Boolean

		' Check to see if an item with the key exists
		Return _dictionary.ContainsKey(key)

	End Function

	''' <summary>
	''' Removes the item with the specified key from the collection.
	''' </summary>
	Public Function Remove(ByVal key As String) As Boolean

		' On an instance that has never been added to, this targets the shared empty
		' dictionary and changes nothing.
		Return _dictionary.Remove(key)

	End Function

	''' <summary>
	''' Returns a String containing a simple list of the items in this StringDictionary.
	''' </summary>
	Public Overrides Function ToString() As String
		' Lists at most the first ten items, counting from 1.
		Return Me.ToString(1, 10)
	End Function

	''' <summary>
	''' Returns the starting index to length items in this StringDictionary as a String.
	''' </summary>
	Public Overloads Function ToString(ByVal startIndex As Integer, ByVal length As Integer) As String

		Dim builder As New StringBuilder("StringDictionary (")
		builder.Append(_dictionary.Count)
		builder.Append(" items)")

		Dim index As Integer = 1

		For Each item As String In _dictionary.Values
			' Positions count from 1. For example, startIndex 3 with length 2 lists items 3
			' and 4. The header always shows the full count.
			If (index >= startIndex And index < startIndex + length) Then

				builder.Append(ChrW(13) & ChrW(10))
				builder.Append("(")
				builder.Append(index.ToString())
				builder.Append(") ")

				' A Nothing value throws here and is swallowed, leaving only "(n) " for that
				' entry.
				Try
					builder.Append(item.ToString())
				Catch
				End Try
			End If
			index += 1
		Next

		Return builder.ToString()

	End Function


	''' Creates a shallow copy of this StringDictionary.
	Public Function Clone() As StringDictionary

		Dim stringDictionary As New StringDictionary
		For Each keyValuePair As KeyValuePair(Of String, String) In _dictionary
			' Add takes the value first. Cloning an empty instance leaves the copy on the
			' shared empty dictionary.
			stringDictionary.Add(keyValuePair.Value, keyValuePair.Key)
		Next

		Return stringDictionary

	End Function

	''' <summary>
	''' Enable use of a <c>For Each</c> loop to enumerate items in the collection
	''' </summary>
	Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return Me.GetEnumerator()
	End Function
End Class
