/*
 * Exposes the IMarkupServices2 interface over the Firefox HTML editor. Only CreateMarkupPointer,
 * MovePointersToRange and MoveRangeToPointers do any work; every other method throws
 * NotImplementedException. Pointers and ranges must be the adaptor types this code produces
 * (MarkupPointerAdaptor and HtmlRangeObjectAdaptor), because they are cast to those concrete
 * classes. A caller typically creates two pointers, places them with MovePointersToRange, and
 * later rebuilds a range from them with MoveRangeToPointers.
 */
using System;
using quavitra;

namespace Adaptor
{
	public class MarkupServicesAdaptor: HtmlDocumentAdaptor, IMarkupServices2
	{
		public MarkupServicesAdaptor(FirefoxHtmlEditor adaptor)
			: base(adaptor)
		{
		}

		#region IMarkupServices2 Members

		public void CreateMarkupPointer(out quavitra.IMarkupPointer ppPointer)
		{
			// Each pointer is bound to the editor held by the HtmlDocumentAdaptor base.
			ppPointer = new MarkupPointerAdaptor(FirefoxHtmlEditor);
		}

		public void CreateMarkupContainer(quavitra.IMarkupContainer ppMarkupContainer)
		{
			throw new NotImplementedException();
		}

		public void CreateElement(quavitra.ELEMENT_TAG_ID tagID, string pchAttributes, quavitra.IHTMLElement ppElement)
		{
			throw new NotImplementedException();
		}

		public void CloneElement(quavitra.IHTMLElement pElemCloneThis, quavitra.IHTMLElement ppElementTheClone)
		{
			throw new NotImplementedException();
		}

		public void InsertElement(quavitra.IHTMLElement pElementInsert, quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish)
		{
			throw new NotImplementedException();
		}

		public void RemoveElement(quavitra.IHTMLElement pElementRemove)
		{
			throw new NotImplementedException();
		}

		public void Remove(quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish)
		{
			throw new NotImplementedException();
		}

		public void Copy(quavitra.IMarkupPointer pPointerSourceStart, quavitra.IMarkupPointer pPointerSourceFinish, quavitra.IMarkupPointer pPointerTarget)
		{
			throw new NotImplementedException();
		}

		public void Move(quavitra.IMarkupPointer pPointerSourceStart, quavitra.IMarkupPointer pPointerSourceFinish, quavitra.IMarkupPointer pPointerTarget)
		{
			throw new NotImplementedException();
		}

		public void InsertText(string pchText, int cch, quavitra.IMarkupPointer pPointerTarget)
		{
			throw new NotImplementedException();
		}

		public void ParseString(string pchHTML, uint dwFlags, quavitra.IMarkupContainer ppContainerResult, quavitra.IMarkupPointer ppPointerStart, quavitra.IMarkupPointer ppPointerFinish)
		{
			throw new NotImplementedException();
		}

		public void ParseGlobal(int hglobalHTML, uint dwFlags, quavitra.IMarkupContainer ppContainerResult, quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish)
		{
			throw new NotImplementedException();
		}

		public void IsScopedElement(quavitra.IHTMLElement pElement, bool pfScoped)
		{
			throw new NotImplementedException();
		}

		public void GetElementTagId(quavitra.IHTMLElement pElement, quavitra.ELEMENT_TAG_ID ptagId)
		{
			throw new NotImplementedException();
		}

		public void GetTagIDForName(string bstrName, quavitra.ELEMENT_TAG_ID ptagId)
		{
			throw new NotImplementedException();
		}

		public void GetNameForTagID(quavitra.ELEMENT_TAG_ID tagId, string pbstrName)
		{
			throw new NotImplementedException();
		}

		/// <summary>
		/// The explicit casts throw InvalidCastException for any other implementation of these
		/// interfaces.
		/// </summary>
		public void MovePointersToRange(quavitra.IHTMLTxtRange pIRange, quavitra.IMarkupPointer pPointerStart,
			quavitra.IMarkupPointer pPointerFinish)
		{
			HtmlRangeObjectAdaptor htmlRangeObjectAdaptor = (HtmlRangeObjectAdaptor)pIRange;
			MarkupPointerAdaptor markupPointerAdaptorStart = (MarkupPointerAdaptor)pPointerStart;
			MarkupPointerAdaptor markupPointerAdaptorFinish = (MarkupPointerAdaptor)pPointerFinish;

			// The finish offset is the range start plus its length. Example: Offset 5 and Length 3
			// put the start pointer at 5 and the finish pointer at 8.
			int endOffset = htmlRangeObjectAdaptor.Offset + htmlRangeObjectAdaptor.Length;

			// Each pointer gets both a character offset and the matching boundary pointer of the
			// range, so the two pointers stay tied to the range's start and end.
			markupPointerAdaptorStart.SetLocation(htmlRangeObjectAdaptor.Offset, htmlRangeObjectAdaptor.GetStartPointer());
			markupPointerAdaptorFinish.SetLocation(endOffset, htmlRangeObjectAdaptor.GetEndPointer());
		}

		/// <summary>
		/// The range is converted with "as", so a range of another type yields null and then a
		/// NullReferenceException, not the InvalidCastException seen in MovePointersToRange.
		/// </summary>
		public void MoveRangeToPointers(quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish,
			quavitra.IHTMLTxtRange pIRange)
		{
			(pIRange as HtmlRangeObjectAdaptor).SetFromMarkupPointers(pPointerStart, pPointerFinish);
		}

		public void BeginUndoUnit(string pchTitle)
		{
			throw new NotImplementedException();
		}

		public void EndUndoUnit()
		{
			throw new NotImplementedException();
		}

		public void ParseGlobalEx(Object hglobalHTML, int dwFlags, quavitra.IMarkupContainer pContext, out quavitra.IMarkupContainer ppContainerResult,
			quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish)
		{
			throw new NotImplementedException();
		}

		public void ValidateElements(quavitra.IMarkupPointer pPointerStart, quavitra.IMarkupPointer pPointerFinish, quavitra.IMarkupPointer pPointerTarget,
			ref quavitra.IMarkupPointer pPointerStatus, out quavitra.IHTMLElement ppElemFailBottom, out quavitra.IHTMLElement ppElemFailTop)
		{
			throw new NotImplementedException();
		}

		public void SaveSegmentsToClipboard(object pSegmentList, int dwFlags)
		{
			throw new NotImplementedException();
		}

		#endregion
	}
}
