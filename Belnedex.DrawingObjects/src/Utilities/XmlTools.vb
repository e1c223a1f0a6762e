Imports Belnedex.DrawingObjects.Utilities.ConvertValue
Imports Belnedex.DrawingObjects.Utilities.SdoTools

Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Namespace Utilities

	''' <summary>
	''' Xml関連の機能を提供します。
	''' </summary>
	Public Class XmlTools

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String) As XmlAttribute
			' Shared helpers for both sides of the XML format. The writers skip zero, False,
			' empty, Date.MinValue and empty colours, and the matching getters default to those
			' same values, so an omitted value reads back unchanged. Change a skip rule and its
			' getter default together. This overload creates the attribute through
			' element.OwnerDocument, because a node from another document cannot be attached to
			' the element.
			Dim attribute As XmlAttribute = element.OwnerDocument.CreateAttribute(name)
			' XmlAttributeCollection.Append replaces any existing attribute with the same name, so
			' appending a name twice leaves one attribute holding the last value.
			element.Attributes.Append(attribute)
			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As String) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As String, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			' Nothing and "" are both skipped. With alwaysAppend the attribute is still created,
			' so its presence can be tested with ContainsAttribute.
			If Not String.IsNullOrEmpty(value) OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				attribute.Value = value
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Byte) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Byte, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			' Zero is the omitted value for every integer overload, because GetAttributeValueByte
			' and the other getters default to 0.
			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Short) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Short, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Integer) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Integer, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Single) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Single, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' Single.ToString() uses the current culture, so the decimal separator depends on
				' the machine, for example "1.5" or "1,5". Values that are exactly 0 are skipped.
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Double) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Double, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' Double.ToString() uses the current culture's number format, so the reading side
				' must parse with the same culture.
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Decimal) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Decimal, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> 0 OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' Decimal.ToString() keeps trailing zeros from the value's scale, for example
				' 1.50D is written as "1.50", and uses the current culture's separator.
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Boolean) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Boolean, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' Boolean.ToString() writes "True" or "False". False is skipped unless
				' alwaysAppend is set, because the getters default to False.
				attribute.Value = value.ToString()
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Date) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Date, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			If value <> Date.MinValue OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' In a custom date format, '/' and ':' are replaced by the current culture's date
				' and time separators, so the text depends on the machine's culture. Milliseconds
				' and DateTimeKind are not written. Date.MinValue means "not set" and is skipped.
				attribute.Value = value.ToString("yyyy/MM/dd HH:mm:ss")
			End If

			Return attribute
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Color) As XmlAttribute
			Return AppendAttribute(element, name, value, False)
		End Function

		''' <summary>
		''' 属性を追加します。
		''' </summary>
		''' <param name="element">属性を追加する要素。</param>
		''' <param name="name">追加する属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		''' <returns>追加された属性。</returns>
		Public Shared Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As Color, ByVal alwaysAppend As Boolean) As XmlAttribute
			Dim attribute As XmlAttribute = Nothing

			' An empty colour is written only when alwaysAppend is set, and then as an empty
			' value, not as "0".
			If Not IsColorEmpty(value) OrElse alwaysAppend Then
				attribute = AppendAttribute(element, name)
				' Empty text marks an empty colour. A real colour is always written as its ARGB
				' number.
				If IsColorEmpty(value) Then
					attribute.Value = ""
				Else
					' ToArgb gives a signed 32-bit value with alpha in the top byte. For example,
					' opaque red (A=255, R=255, G=0, B=0) is 0xFFFF0000 and is written as
					' "-65536".
					attribute.Value = value.ToArgb().ToString()
				End If
			End If

			Return attribute
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
			' The element is created by the parent's OwnerDocument so it can be appended. Repeated
			' names are allowed, and the readers see only the first one.
			Dim element As XmlElement = parent.OwnerDocument.CreateElement(name)
			parent.AppendChild(element)
			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As String) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As String, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			' Nothing and "" skip the element. With alwaysAppend an element is created with empty
			' text.
			If Not String.IsNullOrEmpty(value) OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Byte) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Byte, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Short) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Short, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Integer) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Integer, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Single) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Single, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Double) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Double, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Decimal) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Decimal, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> 0 OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Boolean) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Boolean, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			' False is omitted, matching the False default of GetElementValueBoolean.
			If value OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString()
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Date) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Date, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			If value <> Date.MinValue OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				element.InnerText = value.ToString("yyyy/MM/dd HH:mm:ss")
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Color) As XmlElement
			Return AppendElement(parent, name, value, False)
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">追加する要素の名前。</param>
		''' <param name="value">要素のテキスト。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合は true。</param>
		''' <returns>追加された要素。</returns>
		Public Shared Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal value As Color, ByVal alwaysAppend As Boolean) As XmlElement
			Dim element As XmlElement = Nothing

			' This follows the same rule as the colour attribute writer. The element exists only
			' for a non-empty colour or when alwaysAppend is set.
			If Not IsColorEmpty(value) OrElse alwaysAppend Then
				element = AppendElement(parent, name)
				' Empty inner text stands for Color.Empty. Any other colour is stored as its
				' signed ARGB number.
				Dim text As String = ""
				If Not IsColorEmpty(value) Then
					text = value.ToArgb().ToString()
				End If
				element.InnerText = text
			End If

			Return element
		End Function

		''' <summary>
		''' 子要素を追加します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="child">追加する子要素。</param>
		Public Shared Sub AppendElementIsChild(ByVal parent As XmlElement, ByVal child As XmlElement)
			' A child with no attributes and no child nodes is dropped rather than appended, so
			' empty groups never reach the file. The child must have been created by the parent's
			' document, or AppendChild throws.
			If child.Attributes.Count <> 0 OrElse child.ChildNodes.Count <> 0 Then
				parent.AppendChild(child)
			End If
		End Sub

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueString(ByVal parent As XmlElement, ByVal name As String) As String
			' An absent attribute yields "". A string attribute written with alwaysAppend and an
			' empty value also yields "".
			Return GetAttributeValue(parent, name, "")
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueByte(ByVal parent As XmlElement, ByVal name As String) As Byte
			' The CByte cast picks the Byte overload of GetAttributeValue. A bare 0 literal is
			' Integer and would call the Integer overload instead. The same applies to the CShort,
			' CSng, CDbl and CDec casts below.
			Return GetAttributeValue(parent, name, CByte(0))
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueShort(ByVal parent As XmlElement, ByVal name As String) As Short
			Return GetAttributeValue(parent, name, CShort(0))
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueInteger(ByVal parent As XmlElement, ByVal name As String) As Integer
			Return GetAttributeValue(parent, name, 0)
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueSingle(ByVal parent As XmlElement, ByVal name As String) As Single
			Return GetAttributeValue(parent, name, CSng(0))
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueDouble(ByVal parent As XmlElement, ByVal name As String) As Double
			Return GetAttributeValue(parent, name, CDbl(0))
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueDecimal(ByVal parent As XmlElement, ByVal name As String) As Decimal
			Return GetAttributeValue(parent, name, CDec(0))
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueBoolean(ByVal parent As XmlElement, ByVal name As String) As Boolean
			Return GetAttributeValue(parent, name, False)
		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueDate(ByVal parent As XmlElement, ByVal name As String) As Date
			' CDate(Nothing) is Date.MinValue, the same value the Date writers treat as "not set".
			Return GetAttributeValue(parent, name, CDate(Nothing))

		End Function

		''' <summary>
		''' それぞれAttributeから、値を取り出します。
		''' </summary>
		Public Shared Function GetAttributeValueColor(ByVal parent As XmlElement, ByVal name As String) As Color
			' Color.Empty matches the value the colour writers skip by default.
			Return GetAttributeValue(parent, name, Color.Empty)
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As String) As String
			Dim value As String = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				' A present but empty attribute returns "", not defaultValue. The default applies
				' only when the attribute is absent.
				value = attribute.Value
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Byte) As Byte
			Dim value As Byte = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToByte(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Short) As Short
			Dim value As Short = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToShort(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Integer) As Integer
			Dim value As Integer = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToInt(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Single) As Single
			Dim value As Single = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToSingle(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Double) As Double
			Dim value As Double = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToDouble(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Decimal) As Decimal
			Dim value As Decimal = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToDecimal(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Boolean) As Boolean
			Dim value As Boolean = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToBool(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Date) As Date
			Dim value As Date = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				value = ToDate(attribute.Value)
			End If

			Return value
		End Function

		''' <summary>
		''' Attributeから、値を取り出します。
		''' </summary>
		''' <param name="element">XmlElement。</param>
		''' <param name="name">Attributeの名前。</param>
		''' <param name="defaultValue">Attributeがない場合の値。</param>
		''' <returns>Attributeの値。</returns>
		Public Shared Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As Color) As Color
			Dim value As Color = defaultValue

			Dim attribute As XmlAttribute = element.GetAttributeNode(name)
			If attribute IsNot Nothing Then
				' A stored ARGB of 0 always reads back as Color.Empty. A colour whose ARGB is 0,
				' which is fully transparent black, therefore cannot be told apart from Empty
				' after loading. Only the attribute reader applies this rule; the element reader
				' relies on ToColor.
				Dim argb As Integer = ToInt(attribute.Value)
				If argb = 0 Then
					value = Color.Empty
				Else
					value = Color.FromArgb(argb)
				End If
			End If

			Return value
		End Function

		''' <summary>
		''' 指定した名前を持つ子要素を取得します。
		''' </summary>
		Public Shared Function GetChildElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
			Dim element As XmlElement = Nothing
			' Each child node is cast to XmlElement. The parent must hold only element children,
			' because a text, comment or CDATA child makes the loop throw InvalidCastException.
			' Only the first child whose qualified Name matches is returned, and Nothing is
			' returned when none matches.
			For Each child As XmlElement In parent.ChildNodes
				If child.Name = name Then
					element = child
					Exit For
				End If
			Next
			Return element
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueString(ByVal parent As XmlElement, ByVal name As String) As String
			Return GetElementValue(parent, name, "")
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueByte(ByVal parent As XmlElement, ByVal name As String) As Byte
			Return GetElementValue(parent, name, CByte(0))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueShort(ByVal parent As XmlElement, ByVal name As String) As Short
			Return GetElementValue(parent, name, CShort(0))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueInteger(ByVal parent As XmlElement, ByVal name As String) As Integer
			Return GetElementValue(parent, name, 0)
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueSingle(ByVal parent As XmlElement, ByVal name As String) As Single
			Return GetElementValue(parent, name, CSng(0))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueDouble(ByVal parent As XmlElement, ByVal name As String) As Double
			Return GetElementValue(parent, name, CDbl(0))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueDecimal(ByVal parent As XmlElement, ByVal name As String) As Decimal
			Return GetElementValue(parent, name, CDec(0))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueBoolean(ByVal parent As XmlElement, ByVal name As String) As Boolean
			Return GetElementValue(parent, name, False)
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueDate(ByVal parent As XmlElement, ByVal name As String) As Date
			Return GetElementValue(parent, name, CDate(Nothing))
		End Function

		''' <summary>
		''' それぞれの要素から、値を取り出します。
		''' </summary>
		Public Shared Function GetElementValueColor(ByVal parent As XmlElement, ByVal name As String) As Color
			Return GetElementValue(parent, name, Color.Empty)
		End Function

		''' <summary>
		''' 子要素から、画像を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <returns>画像。</returns>
		Public Shared Function GetElementValueImage(ByVal parent As XmlElement, ByVal name As String) As SdoImageInfo
			Dim image As SdoImageInfo = Nothing

			' A missing element, or text that cannot be turned into an image, gives Nothing
			' instead of an exception.
			If ContainsChildElement(parent, name) Then
				Try
					' The indexer returns the first child element with this name, matching the
					' element found by ContainsChildElement.
					image = XmlTextToSdoImage(parent(name).InnerText)
				Catch
				End Try
			End If

			Return image
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As String) As String
			Dim value As String = defaultValue

			If ContainsChildElement(parent, name) Then
				' InnerText joins all descendant text, so an element with nested children returns
				' their combined text.
				value = parent(name).InnerText
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Byte) As Byte
			Dim value As Byte = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToByte(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Short) As Short
			Dim value As Short = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToShort(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Integer) As Integer
			Dim value As Integer = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToInt(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Single) As Single
			Dim value As Single = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToSingle(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Double) As Double
			Dim value As Double = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToDouble(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Decimal) As Decimal
			Dim value As Decimal = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToDecimal(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Boolean) As Boolean
			Dim value As Boolean = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToBool(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Date) As Date
			Dim value As Date = defaultValue

			If ContainsChildElement(parent, name) Then
				value = ToDate(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' Elementから、値を取り出します。
		''' </summary>
		''' <param name="parent">親要素。</param>
		''' <param name="name">子要素の名前。</param>
		''' <param name="defaultValue">子要素がない場合の値。</param>
		''' <returns>子要素の値。</returns>
		Public Shared Function GetElementValue(ByVal parent As XmlElement, ByVal name As String, ByVal defaultValue As Color) As Color
			Dim value As Color = defaultValue

			If ContainsChildElement(parent, name) Then
				' Colour elements are read through ToColor, while colour attributes are read
				' through ToInt with an explicit 0-to-Empty rule.
				value = ToColor(parent(name).InnerText)
			End If

			Return value
		End Function

		''' <summary>
		''' XMLドキュメントのインスタンスを生成します。
		''' </summary>
		Public Shared Function CreateXmlDocument() As XmlDocument
			' UTF-8 is the default encoding for every new document.
			Return CreateXmlDocument(Encoding.UTF8)
		End Function

		''' <summary>
		''' XMLドキュメントのインスタンスを生成します。
		''' </summary>
		''' <param name="encoding">使用する文字コード。</param>
		Public Shared Function CreateXmlDocument(ByVal encoding As Encoding) As XmlDocument
			Dim document As New XmlDocument()
			' The declaration records encoding.WebName, for example "utf-8" for Encoding.UTF8.
			' XmlDocument.Save to a path writes in the encoding named here.
			document.AppendChild(document.CreateXmlDeclaration("1.0", encoding.WebName, Nothing))
			Return document
		End Function

		''' <summary>
		''' ファイルが読み取り専用か判定します。
		''' </summary>
		''' <param name="filePath">ファイルのパス。</param>
		''' <returns>読み取り専用の場合 true。</returns>
		Public Shared Function IsFileReadOnly(ByVal filePath As String) As Boolean
			' Starts as True, so any failure to open for writing reports read-only. This covers
			' access denied, a sharing lock, a missing folder or an invalid path.
			Dim isReadOnly As Boolean = True
			Try
				' File.OpenWrite creates the file when it does not exist. A missing path therefore
				' returns False and leaves an empty file behind. The file is opened only to test
				' write access and is closed again straight away.
				Dim stream As FileStream = File.OpenWrite(filePath)
				If stream IsNot Nothing Then
					stream.Close()
					isReadOnly = False
				End If
			Catch
			End Try
			Return isReadOnly
		End Function

		''' <summary>
		''' XMLファイルを読み込みます。
		''' </summary>
		''' <param name="filePath">XMLファイルのパス。</param>
		Public Shared Function LoadXml(ByVal filePath As String) As XmlDocument
			Dim document As XmlDocument = Nothing

			' A missing file returns Nothing without any message. A file that fails to parse shows
			' a message and also returns Nothing, so callers cannot tell the two cases apart by
			' the result.
			If File.Exists(filePath) Then
				document = New XmlDocument()
				' With no resolver, Load does not fetch external DTDs or entities referenced by
				' the file. Parsing uses only the file's own content.
				document.XmlResolver = Nothing
				Try
					document.Load(filePath)
				Catch ex As Exception
					' Errors are reported in a modal message box with the product name as caption,
					' not rethrown. These methods are meant to be called from the UI thread.
					MessageBox.Show(ex.Message & Environment.NewLine & Environment.NewLine & "ファイル名: '" & filePath & "'", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					document = Nothing
				End Try
			End If

			Return document
		End Function

		''' <summary>
		''' XMLファイルを保存します。
		''' </summary>
		''' <param name="document">XmlDocument。</param>
		''' <param name="filePath">保存先のファイルのパス。</param>
		''' <returns>正常終了の場合 true。</returns>
		Public Shared Function SaveXml(ByVal document As XmlDocument, ByVal filePath As String) As Boolean
			Return SaveXml(document, filePath, False)
		End Function

		''' <summary>
		''' XMLファイルを保存します。
		''' </summary>
		''' <param name="document">XmlDocument。</param>
		''' <param name="filePath">保存先のファイルのパス。</param>
		''' <param name="createFolder">フォルダを作成する場合 true。</param>
		''' <returns>正常終了の場合 true。</returns>
		Public Shared Function SaveXml(ByVal document As XmlDocument, ByVal filePath As String, ByVal createFolder As Boolean) As Boolean
			' Stays True unless an exception is caught. A False return means the user has already
			' seen an error message.
			Dim success As Boolean = True

			Try
				If createFolder Then
					' Only the directory part of the path is created. Nested missing folders are
					' created by CreateDirectory in one call.
					Dim folderPath As String = Path.GetDirectoryName(filePath)
					If Not Directory.Exists(folderPath) Then
						Directory.CreateDirectory(folderPath)
					End If
				End If

				' Save overwrites an existing file. Any failure here or in folder creation is
				' caught below and turned into a False result.
				document.Save(filePath)

			Catch ex As Exception
				MessageBox.Show(ex.Message & Environment.NewLine & Environment.NewLine & "ファイル名: '" & filePath & "'", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				success = False
			End Try

			Return success
		End Function

		''' <summary>
		''' 指定した名前を持つ子要素が存在するか確認します。
		''' </summary>
		Public Shared Function ContainsChildElement(ByVal parent As XmlElement, ByVal name As String) As Boolean
			Dim value As Boolean = False
			' This uses the same cast rule as GetChildElement. Name is the qualified name, so a
			' prefixed element such as "p:x" does not match "x".
			For Each child As XmlElement In parent.ChildNodes
				If child.Name = name Then
					value = True
					Exit For
				End If
			Next
			Return value
		End Function

		''' <summary>
		''' 指定した名前を持つ属性が存在するか確認します。
		''' </summary>
		Public Shared Function ContainsAttribute(ByVal element As XmlElement, ByVal name As String) As Boolean
			' True even when the attribute's value is empty, which is how alwaysAppend entries can
			' be detected.
			If element.GetAttributeNode(name) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Function

		''' <summary>
		''' XMLテキストから画像を生成します。
		''' </summary>
		''' <param name="xmlText">XMLに保存されている文字列。</param>
		Public Shared Function XmlTextToSdoImage(ByVal xmlText As String) As SdoImageInfo
			Dim image As SdoImageInfo = Nothing
			Try
				' The text is converted to bytes by ToBytes and then to an image. Any failure in
				' either step returns Nothing.
				image = SdoImageInfo.FromImageBytes(ToBytes(xmlText))
			Catch
			End Try
			Return image
		End Function

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String, ByVal alwaysAppend As Boolean)
			If Not String.IsNullOrEmpty(value) OrElse alwaysAppend Then
				' XmlWriter accepts an attribute only right after WriteStartElement and before any
				' content is written. Otherwise it throws InvalidOperationException.
				writer.WriteAttributeString(name, value)
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Byte)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Byte, ByVal alwaysAppend As Boolean)
			' A Byte of 0 is skipped, matching the 0 default used when reading.
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Short)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Short, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Integer)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Integer, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Single)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Single, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Double)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Double, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Decimal)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Decimal, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Boolean)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Boolean, ByVal alwaysAppend As Boolean)
			If value OrElse alwaysAppend Then
				writer.WriteAttributeString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Date)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Date, ByVal alwaysAppend As Boolean)
			If value <> Date.MinValue OrElse alwaysAppend Then
				' This uses the same culture-dependent format and MinValue rule as the DOM date
				' writers, so both write paths produce the same text.
				writer.WriteAttributeString(name, value.ToString("yyyy/MM/dd HH:mm:ss"))
			End If
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Color)
			WriteAttribute(writer, name, value, False)
		End Sub

		''' <summary>
		''' 属性を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">属性の名前。</param>
		''' <param name="value">属性の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteAttribute(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Color, ByVal alwaysAppend As Boolean)
			' An empty colour is written as an empty attribute only with alwaysAppend. Otherwise
			' nothing is written.
			If Not IsColorEmpty(value) OrElse alwaysAppend Then
				Dim text As String = ""
				If Not IsColorEmpty(value) Then
					text = value.ToArgb().ToString()
				End If
				writer.WriteAttributeString(name, text)
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String, ByVal alwaysAppend As Boolean)
			If Not String.IsNullOrEmpty(value) OrElse alwaysAppend Then
				' WriteElementString writes a complete start tag, text and end tag, so it must not
				' be called while an attribute is still open.
				writer.WriteElementString(name, value)
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Byte)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Byte, ByVal alwaysAppend As Boolean)
			' Zero is omitted for elements just as for attributes, so a missing element reads back
			' as 0.
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Short)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Short, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Integer)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Integer, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Single)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Single, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Double)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Double, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Decimal)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Decimal, ByVal alwaysAppend As Boolean)
			If value <> 0 OrElse alwaysAppend Then
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Boolean)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Boolean, ByVal alwaysAppend As Boolean)
			If value OrElse alwaysAppend Then
				' Written as "True" or "False". Only True appears unless alwaysAppend is set.
				writer.WriteElementString(name, value.ToString())
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Date)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Date, ByVal alwaysAppend As Boolean)
			If value <> Date.MinValue OrElse alwaysAppend Then
				' The element text uses the same date format as the attributes, so one parser
				' reads both.
				writer.WriteElementString(name, value.ToString("yyyy/MM/dd HH:mm:ss"))
			End If
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Color)
			WriteElement(writer, name, value, False)
		End Sub

		''' <summary>
		''' 要素を書き込みます。
		''' </summary>
		''' <param name="writer">XmlWriter。</param>
		''' <param name="name">要素の名前。</param>
		''' <param name="value">要素の値。</param>
		''' <param name="alwaysAppend">要素を常に追加する場合 true。</param>
		Public Shared Sub WriteElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Color, ByVal alwaysAppend As Boolean)
			If Not IsColorEmpty(value) OrElse alwaysAppend Then
				Dim text As String = ""
				If Not IsColorEmpty(value) Then
					text = value.ToArgb().ToString()
				End If
				writer.WriteElementString(name, text)
			End If
		End Sub

	End Class

End Namespace
