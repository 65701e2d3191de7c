/*
 * Wraps late-bound calls on InDesign scripting objects behind typed static helpers. Most helpers
 * pass a member name, such as the accessor names get_Label or set_Label, to InvokeMethod.
 * InvokeMethod resolves the object's interop type by name, invokes the method by reflection and
 * unwraps reflection's TargetInvocationException, so callers see the COM or binder exception
 * itself. The OrNull and Try variants turn the RuntimeBinderException thrown for a missing method
 * into null or false. Helpers that may receive transparent proxies check
 * RemotingServices.IsTransparentProxy and route through LogAndInvokeUndocumentedAction or
 * LogAndInvokeUndocumentedFunction, which unwrap the proxied object, optionally log the call and
 * response, and run a callback that re-enters the same helper with the unwrapped object.
 */
using PtxUtils;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using System.Windows;
using InDesign;
using Microsoft.CSharp.RuntimeBinder;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;
using System.Reflection;

namespace PublishingAssistant
{
    // Provides methods to access InDesign objects.
    public static class IDO
    {
        public static InDesign.Page ActivePage(Object o)
        {
            // get_ActivePage is the compiled accessor of the ActivePage property, so reflection
            // finds it as an ordinary method; the cast throws InvalidCastException if the result
            // is not an InDesign.Page.
            return (InDesign.Page)InvokeMethod(o, "get_ActivePage");
        }
        public static InDesign.CharacterStyle AppliedCharacterStyle(Object o)
        {
            return (InDesign.CharacterStyle)InvokeMethod(o, "get_AppliedCharacterStyle");
        }
        public static InDesign.ObjectStyle AppliedObjectStyle(Object o)
        {
            return (InDesign.ObjectStyle)InvokeMethod(o, "get_AppliedObjectStyle");
        }
        public static InDesign.ParagraphStyle AppliedParagraphStyle(Object o)
        {
            return (InDesign.ParagraphStyle)InvokeMethod(o, "get_AppliedParagraphStyle");
        }
        public static void ApplyCharacterStyle(Object o, InDesign.CharacterStyle cs)
        {
            InvokeMethod(o, "ApplyCharacterStyle", cs);
        }
        public static void ApplyObjectStyle(
            Object o, InDesign.ObjectStyle os, bool clearOverrides, bool clearOverridesThruRootStyle)
        {
            // Both flags go to the interop ApplyObjectStyle unchanged and in this order, after the
            // style.
            InvokeMethod(o, "ApplyObjectStyle", os, clearOverrides, clearOverridesThruRootStyle);
        }
        public static void ApplyStyle(InDesign.Paragraph p, InDesign.ParagraphStyle ps, bool clearOverrides)
        {
            // The two public ApplyStyle overloads only narrow the style argument to a paragraph or
            // character style at compile time; both share one reflective call.
            ApplyStylePrivate(p, ps, clearOverrides);
        }
        public static void ApplyStyle(Object o, InDesign.CharacterStyle cs, bool clearOverrides)
        {
            ApplyStylePrivate(o, cs, clearOverrides);
        }
        private static void ApplyStylePrivate(Object o, Object style, bool clearOverrides)
        {
            InvokeMethod(o, "ApplyStyle", style, clearOverrides);
        }
        [DebuggerNonUserCode]
        public static double Baseline(Object o)
        {
            // The boxed result is unboxed straight to double, so it must really be a double; any
            // other boxed numeric type throws InvalidCastException.
            return (double)InvokeMethod(o, "get_Baseline");
        }
        public static InDesign.Characters Characters(Object o)
        {
            return (InDesign.Characters)InvokeMethod(o, "get_Characters");
        }
        public static string Contents(Object o)
        {
            // get_Contents comes back as object, so the value goes through
            // IDUtilities.ContentsToString instead of a direct string cast.
            return IDUtilities.ContentsToString(InvokeMethod(o, "get_Contents"));
        }
        public static int Count(Object o)
        {
            return (int)InvokeMethod(o, "get_Count");
        }
        public static void Delete(Object o)
        {
            try
            {
                InvokeMethod(o, "Delete");
            }
            catch (COMException ex)
            {
                // Every COMException from the first attempt is logged, including the ones that are
                // rethrown.
                ErrorUtils.LogException(ex);
                // Only HResult 11274 leads to a retry, which sets Locked to false and calls Delete
                // once more. Any other code is rethrown by the bare throw with its stack intact,
                // and a failure of the second attempt propagates out of the catch block.
                if (ex.HResult != 11274)
                    throw;
                SetLocked(o, false);
                InvokeMethod(o, "Delete");
            }
        }
        public static InDesign.DocumentPreference DocumentPreferences(Object o)
        {
            return (InDesign.DocumentPreference)InvokeMethod(o, "get_DocumentPreferences");
        }
        public static void Export(Document document, idExportFormat exportFormat, string path)
        {
            // Only when PAGlobal.IDVersion reports the CJK region does the document go through
            // ExportCJK; every other region calls Export on the interop document directly.
            if(PAGlobal.IDVersion.IDRegion == IDRegions.CJK)
            {
                ExportCJK(document, exportFormat, path);
            }
            else
            {
                document.Export(exportFormat, path);
            }
        }
        private static void ExportCJK(Document document, idExportFormat exportFormat, string path)
        {
            // In the direct branch, Export is called through dynamic and so is bound at run time.
            dynamic dDocument = document;
            if (RemotingServices.IsTransparentProxy(dDocument))
            {
                // For a transparent proxy, the helper unwraps the document, logs an Export call
                // with the format and path, and hands the unwrapped document to this lambda. The
                // recursive call then takes the direct branch unless that object is itself a
                // proxy.
                LogAndInvokeUndocumentedAction<Document>(document, "Export", new object[] {exportFormat, path}, x =>
                {
                    ExportCJK(x, exportFormat, path);
                });
            }
            else
            {
                dDocument.Export(exportFormat, path);
            }
        }
        public static object FindPreferences(Object o)
        {
            return InvokeMethod(o, "get_FindPreferences");
        }
        public static object FindText(Object o)
        {
            // false is passed as FindText's argument, and the found items come back untyped as
            // object.
            return InvokeMethod(o, "FindText", false);
        }
        [DebuggerNonUserCode]
        public static object FindTextOrNull(Object o)
        {
            try
            {
                return InvokeMethod(o, "FindText", false);
            }
            catch (COMException ex)
            {
                // Only ErrorCode 33794 is turned into null; every other COM error is rethrown.
                if (ex.ErrorCode == 33794)
                    return null;
                throw;
            }
        }
        public static object FirstItem(Object o)
        {
            return InvokeMethod(o, "FirstItem");
        }
        public static double[] GeometricBounds(Object o)
        {
            // IDClassUtilities.DoubleArray converts the COM value to a double array. InDesign
            // orders geometric bounds as top, left, bottom, right, which MoveToPage relies on when
            // it reads index 1.
            return IDClassUtilities.DoubleArray(InvokeMethod(o, "get_GeometricBounds"));
        }
        public static Bounds GetBounds(Object o)
        {
            return Bounds.FromIDBounds(GeometricBounds(o));
        }
        public static InDesign.Graphics Graphics(Object o)
        {
            return (InDesign.Graphics)InvokeMethod(o, "get_Graphics");
        }
        public static double HorizontalScale(Object o)
        {
            return (double)InvokeMethod(o, "get_HorizontalScale");
        }
        public static int Id(Object o)
        {
            return (int)InvokeMethod(o, "get_Id");
        }
        public static int Index(Object o)
        {
            return (int)InvokeMethod(o, "get_Index");
        }
        public static InDesign.InsertionPoints InsertionPoints(Object o)
        {
            return (InDesign.InsertionPoints)InvokeMethod(o, "get_InsertionPoints");
        }
        public static InDesign.Link ItemLink(Object o)
        {
            return (InDesign.Link)InvokeMethod(o, "get_ItemLink");
        }
        public static string Label(Object o)
        {
            return (string)InvokeMethod(o, "get_Label");
        }
        public static InDesign.Lines Lines(Object o)
        {
            return (InDesign.Lines)InvokeMethod(o, "get_Lines");
        }
        public static string Name(Object o)
        {
            return (string)InvokeMethod(o, "get_Name");
        }
        public static InDesign.Paragraphs Paragraphs(Object o)
        {
            return (InDesign.Paragraphs)InvokeMethod(o, "get_Paragraphs");
        }
        public static double RotationAngle(Object o)
        {
            return (double)InvokeMethod(o, "get_RotationAngle");
        }
        public static object Parent(Object o)
        {
            return InvokeMethod(o, "get_Parent");
        }
        public static InDesign.Page ParentPage(Object o)
        {
            return (InDesign.Page)InvokeMethod(o, "get_ParentPage");
        }
        public static InDesign.Story ParentStory(Object o)
        {
            return (InDesign.Story)InvokeMethod(o, "get_ParentStory");
        }
        public static InDesign.TextFrames TextFrames(Object o)
        {
            return (InDesign.TextFrames)InvokeMethod(o, "get_TextFrames");
        }
        public static InDesign.TextStyleRanges TextStyleRanges(Object o)
        {
            return (InDesign.TextStyleRanges)InvokeMethod(o, "get_TextStyleRanges");
        }
        public static InDesign.TextWrapPreference TextWrapPreferences(Object o)
        {
            return (InDesign.TextWrapPreference)InvokeMethod(o, "get_TextWrapPreferences");
        }
        public static InDesign.idTextWrapModes TextWrapType(InDesign.TextWrapPreference twp)
        {
            // The boxed enum is unboxed to idTextWrapModes, which succeeds only for that exact
            // enum type.
            return (InDesign.idTextWrapModes)InvokeMethod(twp, "get_TextWrapType");
        }
        public static void SetTextWrapType(InDesign.TextWrapPreference twp, InDesign.idTextWrapModes textWrapMode)
        {
            InvokeMethod(twp, "set_TextWrapType", textWrapMode);
        }
        public static double VerticalScale(Object o)
        {
            return (double)InvokeMethod(o, "get_VerticalScale");
        }
 
        /// <summary>
        /// A RuntimeBinderException here means the object's interop type has no get_Characters
        /// method, so null reports a missing member rather than an empty collection; COM errors
        /// still propagate. DebuggerNonUserCode keeps the debugger from stopping in these helpers.
        /// </summary>
        [DebuggerNonUserCode]
        public static InDesign.Characters CharactersOrNull(Object o)
        {
            try
            {
                return (InDesign.Characters)InvokeMethod(o, "get_Characters");
            }
            catch (RuntimeBinderException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static InDesign.Paragraphs ParagraphsOrNull(Object o)
        {
            try
            {
                return (InDesign.Paragraphs)InvokeMethod(o, "get_Paragraphs");
            }
            catch (RuntimeBinderException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static List<IDTextFrame> ParentTextFramesOrNull(Object o)
        {
            try
            {
                // The helper returns null both when the member is missing and when the property
                // itself yields null. A collection with no items yields an empty list instead.
                var frames = ParentTextFramePrivate(o);
                if (frames == null)
                {
                    return null;
                }
                var idTextFrames = new List<IDTextFrame>();
                // InDesign collection indexes start at 1, so the loop runs from 1 up to and
                // including Count; for Count 3 it reads items 1, 2 and 3. A binder failure inside
                // the loop discards the partly built list and returns null.
                for (var i = 1; i <= frames.Count; ++i)
                {
                    // Each element is first mapped through IDUtilities.MyParentTextFrame and then
                    // wrapped in an IDTextFrame, which InvokeMethod unwraps again through
                    // GetBackingTextFrame.
                    idTextFrames.Add(new IDTextFrame(IDUtilities.MyParentTextFrame(frames[i])));
                }
                return idTextFrames;
            }
            catch (RuntimeBinderException)
            {
                return null;
            }
        }
        private static InDesign.Objects ParentTextFramePrivate(Object o)
        {
            return (InDesign.Objects)InvokeMethod(o, "get_ParentTextFrames");
        }
        [DebuggerNonUserCode]
        public static InDesign.InsertionPoint StoryOffsetOrNull(Object o)
        {
            try
            {
                // As with the other OrNull helpers, only a missing get_StoryOffset member gives
                // null.
                return (InDesign.InsertionPoint)InvokeMethod(o, "get_StoryOffset");
            }
            catch (RuntimeBinderException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static InDesign.InsertionPoints InsertionPointsOrNull(Object o)
        {
            try
            {
                return (InDesign.InsertionPoints)InvokeMethod(o, "get_InsertionPoints");
            }
            catch (RuntimeBinderException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static Tuple<Page, bool> TryParentPage(Object o)
        {
            try
            { 
                // The flag separates an object whose type lacks get_ParentPage, reported as (null,
                // false), from one that has it. In the true case the returned page may itself
                // still be null.
                return new Tuple<Page, bool>((Page)InvokeMethod(o, "get_ParentPage"), true);
            }
            catch (RuntimeBinderException)
            {
                return new Tuple<Page, bool>(null, false);
            }
        }
        public static void ClearOverrides(Object o)
        {
            // idOverrideType.idAll clears every kind of override in one call.
            InvokeMethod(o, "ClearOverrides", idOverrideType.idAll);
        }
        public static void ClearObjectStyleOverrides(Object o)
        {
            InvokeMethod(o, "ClearObjectStyleOverrides");
        }
        public static void FlipItem(Object o, idFlip flip)
        {
            // The flip is always made about the item's center anchor point.
            InvokeMethod(o, "FlipItem", flip, idAnchorPoint.idCenterAnchor);
        }
        public static void Move(Object o, double[] to, double[] by)
        {
            InvokeMethod(o, "Move", to, by);
        }
        private static void Move(Object o, double[] to)
        {
            // Reflection needs a value for every parameter, so Type.Missing fills the second
            // parameter of the interop Move as an omitted optional argument.
            InvokeMethod(o, "Move", to, Type.Missing);
        }
        private static void Move(Object o, InDesign.Page page)
        {
            // This is the same pattern as the point overload, but the first argument is a page
            // instead of a coordinate pair.
            InvokeMethod(o, "Move", page, Type.Missing);
        }
        public static object MoveToPage(Object o, InDesign.Page page, bool rtl)
        {
            var to = new double[2];
            // gb is read before any move and handed, with the page and the reading direction, to
            // GeometryUtilities.AdjustGbLeftRightMargins. No result is captured, so only changes
            // made to the array itself reach the values used below.
            var gb = GeometricBounds(o);
            GeometryUtilities.AdjustGbLeftRightMargins(page, gb, rtl);
            // Index 1 of the bounds is the left edge and becomes the x of the target point. The y
            // is the page's top margin as given by the IDTop extension.
            to[0] = gb[1];
            to[1] = page.MarginPreferences.IDTop();
            // The item is moved onto the page first and then to the point, so the second move sets
            // its final position on that page. The same reference o is returned.
            Move(o, page);
            Move(o, to);
            return o;
        }
        public static void SetAppliedCharacterStyle(Object o, InDesign.CharacterStyle style)
        {
            InvokeMethod(o, "set_AppliedCharacterStyle", style);
        }
        public static void SetAppliedParagraphStyle(Object o, InDesign.ParagraphStyle style)
        {

            InvokeMethod(o, "set_AppliedParagraphStyle", style);
        }
        public static void SetContents(Object o, string s)
        {
            InvokeMethod(o, "set_Contents", s);
        }
        /// <remarks>
        /// If we try to set the `EnableLayoutAdjustment` property of a transparent proxy document via
        /// the call in <see cref="JavaScriptTranslator.InterceptCall"/>, InvokeMember fails with the
        /// message: "InvalidCastException: Object cannot be cast from DBNull to Other".
        /// </remarks>
        public static void SetEnableLayoutAdjustment(Document idDocument, bool b)
        {
            if (RemotingServices.IsTransparentProxy(idDocument))
            {
                LogAndInvokeUndocumentedAction<Document>(idDocument, "set_EnableLayoutAdjustment", new object[] {b},
                    x => { SetEnableLayoutAdjustment(x, b); });

            }
            else
            {
                dynamic obj = idDocument;
                // The direct branch reaches the nested LayoutAdjustmentPreferences property
                // through dynamic binding, so no interop cast of the preferences object is needed.
                obj.LayoutAdjustmentPreferences.EnableLayoutAdjustment = b;
            }
        }
        public static void SetEnableDropShadowAndFeather(Object o, bool value)
        {
            // The member name uses a lowercase s in Dropshadow. GetMethod matches names
            // case-sensitively, so this spelling must match the interop type exactly.
            InvokeMethod(o, "set_EnableDropshadowAndFeather", value);
        }
        public static void SetEnableStrokeAndCornerEffects(Object o, bool value)
        {
            InvokeMethod(o, "set_EnableStrokeAndCornerEffects", value);
        }
        public static void SetEnableTransparency(Object o, bool value)
        {
            InvokeMethod(o, "set_EnableTransparency", value);
        }
        public static void SetFindText(Object o, string text)
        {
            InvokeMethod(o, "set_FindText", text);
        }
        public static void SetGeometricBounds(Object o, double[] value)
        {
            InvokeMethod(o, "set_GeometricBounds", value);
        }
        public static void SetLabel(Object o, string value)
        {
            InvokeMethod(o, "set_Label", value);
        }
        public static void SetLocked(Object o, bool value)
        {
            InvokeMethod(o, "set_Locked", value);
        }
        public static void SetHorizontalScale(Object o, double value)
        {
            InvokeMethod(o, "set_HorizontalScale", value);
        }
        public static void SetNoBreak(Object o, bool b)
        {
            InvokeMethod(o, "set_NoBreak", b);
        }
        public static void SetRotationAngle(Object o, double value)
        {
            InvokeMethod(o, "set_RotationAngle", value);
        }
        public static void SetStoryOrientation(InDesign.StoryPreference storyPreference, CJKLayoutEnum o)
        {
            // The CJKLayoutEnum value is cast straight to idHorizontalOrVertical, so the two enums
            // must share underlying numbers for the intended orientation to be set.
            SetStoryOrientation(storyPreference, (idHorizontalOrVertical)o);
        }
        public static void SetStoryOrientation(InDesign.StoryPreference storyPreference, idHorizontalOrVertical o)
        {
            // Proxied preferences are unwrapped, logged and set by the recursive call; plain
            // interop objects are assigned directly.
            if (RemotingServices.IsTransparentProxy(storyPreference))
            {
                LogAndInvokeUndocumentedAction<StoryPreference>(storyPreference, "set_StoryOrientation", new object[] {o}, x =>
                {
                    SetStoryOrientation(x, o);
                });
            }
            else
            {
                storyPreference.StoryOrientation = o;
            }
        }
        public static void SetVerticalScale(Object o, double value)
        {
            InvokeMethod(o, "set_VerticalScale", value);
        }
        public static void SetChangePreferencesToNothing(Object app)
        {
            // Assigning idNothing resets the application's change preferences;
            // SetFindPreferencesToNothing does the same for the find preferences.
            InvokeMethod(app, "set_ChangePreferences", idNothingEnum.idNothing);
        }
        public static void SetFindPreferencesToNothing(Object app)
        {
            InvokeMethod(app, "set_FindPreferences", idNothingEnum.idNothing);
        }
        public static void MoveToPage(Object target, InDesign.Page page)
        {
            // Missing.Value is the same sentinel as Type.Missing, so this overload only moves the
            // item to the page, unlike the three-argument MoveToPage, which also repositions it.
            InvokeMethod(target, "Move", page, Missing.Value);
        }
        public static Object Override(Object target, InDesign.Page page)
        {
            return InvokeMethod(target, "Override", page);
        }
        [DebuggerNonUserCode]
        public static Object ItemFromCollection(Object o, string key)
        {
            // The string overload looks an item up by key and the int overload by index; both go
            // through get_Item.
            return InvokeMethod(o, "get_Item", key);
        }
        public static Object ItemFromCollection(Object o, int index)
        {
            return InvokeMethod(o, "get_Item", index);
        }
        public static Object Search(Object o, String text, bool wholeWord, bool caseSensitive)
        {
            // The arguments are passed positionally as text, whole word and case sensitive,
            // matching the interop Search parameter order.
            return InvokeMethod(o, "Search", text, wholeWord, caseSensitive);
        }
        public static void Select(Object o, idSelectionOptions option)
        {
            InvokeMethod(o, "Select", option);
        }
        // Returns false for a proxy; otherwise compares o with idNothing (1851876449).
        public static bool IsIDNothing(Object o)
        {
            dynamic dObj = o;
            if (RemotingServices.IsTransparentProxy(dObj))
                return false;
            else
                return dObj.Equals(1851876449);
        }
        public static void SetSimpleChineseDefault(InDesign.MojikumiUiPreference mup, bool value)
        {
            if (RemotingServices.IsTransparentProxy(mup))
            {
                // Like the other proxy-aware setters, this one logs the underlying accessor name
                // and then assigns through the unwrapped preference object.
                LogAndInvokeUndocumentedAction<MojikumiUiPreference>(mup, "set_ShowSimpChineseDefault", new object[] {value}, x =>
                {
                    SetSimpleChineseDefault(x, value);
                });
            }
            else
            {
                mup.ShowSimpChineseDefault = value;
            }
        }
        public static void SetTraditionalChineseDefault(InDesign.MojikumiUiPreference mup, bool value)
        {
            if (RemotingServices.IsTransparentProxy(mup))
            {
                LogAndInvokeUndocumentedAction<MojikumiUiPreference>(mup, "set_ShowTradChineseDefault", new object[] {value}, x =>
                {
                    SetTraditionalChineseDefault(x, value);
                });
            }
            else
            {
                mup.ShowTradChineseDefault = value;
            }
        }

        public static Group GroupAdd(Groups o, object[] items)
        {
            if (RemotingServices.IsTransparentProxy(o))
            {
                // Under a proxy, every item is unwrapped before the call because the callback
                // hands the array to the underlying Groups object. The logged arguments are one
                // element holding that unwrapped array.
                var unwrappedList = new List<object>();
                foreach (var item in items)
                {
                    unwrappedList.Add(RemotingServices.GetRealProxy((dynamic)item).GetProxiedObject());
                }
                return LogAndInvokeUndocumentedFunction<Groups, Group>(o, "Add", new object[] {unwrappedList.ToArray()}, x =>
                {
                    // The recursive call gets the unwrapped Groups and, unless that is itself a
                    // proxy, calls Add directly. The new Group then passes through
                    // TransparentProxy.Wrap before the cast back to Group.
                    return GroupAdd(x, unwrappedList.ToArray());
                });
           }
            else
            {
                return o.Add(items);
            }
        }
        public static void SetFrameType(InDesign.StoryPreference sp, int value)
        {
            if (RemotingServices.IsTransparentProxy(sp))
            {
                LogAndInvokeUndocumentedAction<StoryPreference>(sp, "set_FrameType", new object[] {value}, x =>
                {
                    SetFrameType(x, value);
                });
            }
            else
            {
                sp.FrameType = value;
            }
        }
        public static int GetFrameType(InDesign.StoryPreference sp)
        {
            if (RemotingServices.IsTransparentProxy(sp))
            {
                // The method group GetFrameType serves as the callback, so the unwrapped
                // preference re-enters this method; the logged argument list is empty.
                return LogAndInvokeUndocumentedFunction<StoryPreference, int>(sp, "get_FrameType", new object[] {}, GetFrameType);
            }
            else
            {
                return sp.FrameType;
            }
        }
        public static void SetAppliedNamedGrid(ObjectStyle os, NamedGrid ng)
        {
            if (RemotingServices.IsTransparentProxy(os))
            {
                // The grid is unwrapped once, up front, and captured by the callback, so the
                // underlying style receives the unwrapped grid.
                NamedGrid unwrappedNamedGrid = RemotingServices.GetRealProxy((dynamic) ng).GetProxiedObject();
                LogAndInvokeUndocumentedAction<ObjectStyle>(os, "set_AppliedNamedGrid", new object[] {unwrappedNamedGrid}, x =>
                {
                    SetAppliedNamedGrid(x, unwrappedNamedGrid);
                });
            }
            else
            {
                os.AppliedNamedGrid = ng;
            }
        }
        [DebuggerNonUserCode]
        public static object GetTransformAttributeOptions(ObjectStyle style)
        {
            try
            {
                // The try also covers the proxy branch, so failures of the unwrapped call are
                // mapped the same way. COM error -2147352573, RuntimeBinderException and
                // MissingMemberException give null; any other COM error is rethrown.
                if (RemotingServices.IsTransparentProxy(style))
                {
                    return LogAndInvokeUndocumentedFunction<ObjectStyle, object>(style, "get_TransformAttributeOptions", new object[] {}, GetTransformAttributeOptions);
                }
                else
                {
                    return ((dynamic) style).TransformAttributeOptions;
                }
            }
            catch (COMException ex)
            {
                if (ex.ErrorCode == -2147352573)
                    return null;
                throw;
            }
            catch (RuntimeBinderException)
            {
                // Some ObjectStyles do not return the member.
                return null;
            }
            catch (MissingMemberException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static Double? GetTransformAttrHeight(object transformAttributeOption)
        {
            try
            {
                // Null stands for an unavailable height, which is COM error 11281 or a
                // NullReferenceException. In the direct branch, the dynamic value is converted to
                // Double? on return.
                dynamic dOption = transformAttributeOption;
                if (RemotingServices.IsTransparentProxy(dOption))
                {
                    return LogAndInvokeUndocumentedFunction<object, Double?>(
                        transformAttributeOption, "get_TransformAttrHeight", new object[] { },
                        GetTransformAttrHeight);
                }
                else
                {
                    return dOption.TransformAttrHeight;
                }
            }
            catch (COMException ex)
            {
                if (ex.ErrorCode == 11281)
                    return null;
                throw;
            }
            catch (NullReferenceException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static Double? GetTransformAttrWidth(object transformAttributeOption)
        {
            try
            {
                // This mirrors GetTransformAttrHeight, with the same error codes and exceptions
                // mapped to null.
                dynamic dOption = transformAttributeOption;
                if (RemotingServices.IsTransparentProxy(dOption))
                {
                    return LogAndInvokeUndocumentedFunction<object, Double?>(
                        transformAttributeOption, "get_TransformAttrWidth", new object[] { },
                        GetTransformAttrWidth);
                }
                else
                {
                    return dOption.TransformAttrWidth;
                }
            }
            catch (COMException ex)
            {
                if (ex.ErrorCode == 11281)
                    return null;
                throw;
            }
            catch (NullReferenceException)
            {
                return null;
            }
        }
        [DebuggerNonUserCode]
        public static void SetTransformAttrWidth(object transformAttributeOption, double width)
        {
            // The setters have no error mapping, so any COM or binder failure reaches the caller,
            // unlike the two getters above.
            if (RemotingServices.IsTransparentProxy(transformAttributeOption))
            {
                LogAndInvokeUndocumentedAction<object>(transformAttributeOption, "set_TransformAttrWidth",
                    new object[] {width}, x => { SetTransformAttrWidth(x, width); });
            }
            else
            {
                ((dynamic) transformAttributeOption).TransformAttrWidth = width;
            }
        }
        [DebuggerNonUserCode]
        public static void SetTransformAttrHeight(object transformAttributeOption, double height)
        {
            if (RemotingServices.IsTransparentProxy(transformAttributeOption))
            {
                LogAndInvokeUndocumentedAction<object>(transformAttributeOption, "set_TransformAttrHeight",
                    new object[] {height}, x => { SetTransformAttrHeight(x, height); });
            }
            else
            {
                ((dynamic) transformAttributeOption).TransformAttrHeight = height;
            }
        }
        [DebuggerNonUserCode]
        private static T2 LogAndInvokeUndocumentedFunction<T1, T2>(Object o, String functionName, Object[] args,
            Func<T1, T2> action)
            where T1 : class
        {
            // The dynamic cast defers binding to run time, so GetProxiedObject is resolved on the
            // actual proxy class that GetRealProxy returns. The conversion of its result to T1
            // happens at that point as well.
            T1 obj = RemotingServices.GetRealProxy((dynamic) o).GetProxiedObject();

            var javascriptArgs = new List<Object>();
            // The unwrapped arguments feed only the JavaScript log; the action works with whatever
            // values its lambda captured.
            foreach (var arg in args)
            {
                if (RemotingServices.IsTransparentProxy(arg))
                {
                    dynamic dArg = arg;
                    javascriptArgs.Add(RemotingServices.GetRealProxy(dArg).GetProxiedObject());
                }
                else
                {
                    javascriptArgs.Add(arg);
                }
            }

            // Logging happens only when TestingOptions.DoJavaScriptLogging is set. The call is
            // recorded before the action runs and the result after it, so an exception from the
            // action leaves a logged call without a response.
            if (TestingOptions.DoJavaScriptLogging)
                JavaScriptTranslator.InterceptCall(obj, javascriptArgs.ToArray(), functionName);
            var result = action(obj);
            if (TestingOptions.DoJavaScriptLogging)
                JavaScriptTranslator.InterceptResponse(result);
            // The raw result passes through TransparentProxy.Wrap and is then cast to T2, so the
            // wrapped value must still be a T2.
            return (T2) TransparentProxy.Wrap(result);

        }

        private static void LogAndInvokeUndocumentedAction<T1>(Object o, String functionName, Object[] args,
            Action<T1> action)
            where T1 : class
        {
            // Unlike the function variant, obj stays dynamic, so its conversion to T1 happens when
            // it is passed to the action.
            dynamic obj = RemotingServices.GetRealProxy((dynamic) o).GetProxiedObject();

            var javascriptArgs = new List<Object>();
            foreach(var arg in args)
            {
                if (RemotingServices.IsTransparentProxy(arg))
                {
                    dynamic dArg = arg;
                    javascriptArgs.Add(RemotingServices.GetRealProxy(dArg).GetProxiedObject());
                }
                else
                {
                    javascriptArgs.Add(arg);
                }
            }

            if(TestingOptions.DoJavaScriptLogging)
                JavaScriptTranslator.InterceptCall(obj, javascriptArgs.ToArray(), functionName);
            action(obj);
            // An action has no result, so the logged response is null.
            if(TestingOptions.DoJavaScriptLogging)
                JavaScriptTranslator.InterceptResponse(null);
        }

        [DebuggerNonUserCode]
        private static Object InvokeMethod(Object o, String functionName, params object[] args)
        {
            // The type name comes from DebugUtilities.GetTypeName. A null name is logged and
            // raised as PASuspectedUserInterference, while a null functionName is only logged
            // before the lookup continues.
            var instanceTypeName = DebugUtilities.GetTypeName(o);
            if (instanceTypeName == null || functionName == null)
            {
                ErrorUtils.LogParameters("instanceTypeName", instanceTypeName, "functionName", functionName);
                if(instanceTypeName == null)
                {
                    throw new PASuspectedUserInterference();
                }
            }

            // IDTextFrame wraps an InDesign text frame; invoke the method on the backing frame.
            if (instanceTypeName == "IDTextFrame")
            {
                // The wrapper is replaced by its backing frame and the lookup starts again, so
                // every helper here accepts an IDTextFrame as well as a raw frame.
                return InvokeMethod(((IDTextFrame)o).GetBackingTextFrame(), functionName, args);
            }

            // The interop type is built from the name as InDesign. plus the type name, in the
            // Interop.InDesign assembly. Names with get_ and set_ reach property accessors because
            // those compile to ordinary methods.
            Type t = System.Type.GetType("InDesign." + instanceTypeName + ", Interop.InDesign");

            // GetMethod searches public methods by exact, case-sensitive name. A miss becomes a
            // RuntimeBinderException, which is the exception the OrNull and Try helpers catch to
            // report a missing member.
            var method = t.GetMethod(functionName);
            if (method == null)
            {
                throw new RuntimeBinderException("Type= " + instanceTypeName + "; Method= " + functionName);
            }
            try
            {
                // Reflection wraps exceptions from the target in TargetInvocationException.
                // Rethrowing the inner one lets callers test a COMException's HResult or
                // ErrorCode, as Delete and FindTextOrNull do.
                var result = method.Invoke(o, args);
                return result;
            }
            catch (TargetInvocationException ex)
            {
                // For historical reasons, we need to unwrap and rethrow this exception
                throw ex.InnerException;
            }
        }
    }
}
