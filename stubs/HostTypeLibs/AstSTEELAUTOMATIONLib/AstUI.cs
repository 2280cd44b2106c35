// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): AstUI, the user's input
// during a rule's Query. The host program (or a test) queues the answers in the order the rule asks
// for them: a model object for a single pick, an AstObjectsArr (or any list of objects) for a
// multiple pick, a point, an AstUIPick (an object picked at a point, for picks that care which end
// of a beam was hit), or an eUIErrorCodes value for an input the user aborted or got wrong. A failed
// input raises a COMException whose ErrorCode is that value, as the rules expect; every prompt asked
// is recorded.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    /// <summary>An object picked at a point of it.</summary>
    public partial class AstUIPick
    {
        public AstUIPick(IAstObject picked, IPoint3d at)
        {
            Object = picked;
            Point = at;
        }

        public IAstObject Object { get; private set; }
        public IPoint3d Point { get; private set; }
    }

    public partial interface AstUI
    {
        Point3d AcquirePoint(bool useBasePoint, IPoint3d basePoint, bool rubberBand, bool allowNone, int promptId, ref eUIErrorCodes errorCode);
        AstObject AcquireSingleObject(eClassType classType, int promptId, ref eUIErrorCodes errorCode);
        AstObjectsArr AcquireMultipleObjects(eClassType classType, int promptId, ref eUIErrorCodes errorCode);
        AstObject AcquireBeamWithEnd(int promptId, ref eBeamEnd pickedEnd, ref eUIErrorCodes errorCode);
    }

    public partial class AstUIClass : AstUI
    {
        /// <summary>The answers still to give, in order.</summary>
        public readonly Queue<object> Answers = new Queue<object>();

        /// <summary>The prompt ids asked, in order.</summary>
        public readonly List<int> Prompts = new List<int>();

        public AstUIClass()
        {
        }

        public AstUIClass(IEnumerable answers)
        {
            foreach (object answer in answers)
                Answers.Enqueue(answer);
        }

        object Next(int promptId, ref eUIErrorCodes errorCode)
        {
            Prompts.Add(promptId);
            // No answer left: the user pressed Escape.
            object answer = Answers.Count > 0 ? Answers.Dequeue() : (object)eUIErrorCodes.InputAbort;
            if (answer is eUIErrorCodes && (eUIErrorCodes)answer != eUIErrorCodes.kUIOk)
                Fail((eUIErrorCodes)answer, promptId, ref errorCode);
            errorCode = eUIErrorCodes.kUIOk;
            return answer;
        }

        static void Fail(eUIErrorCodes code, int promptId, ref eUIErrorCodes errorCode)
        {
            errorCode = code;
            throw new COMException("Input " + code + " at prompt " + promptId + ".", (int)code);
        }

        public Point3d AcquirePoint(bool useBasePoint, IPoint3d basePoint, bool rubberBand, bool allowNone, int promptId, ref eUIErrorCodes errorCode)
        {
            object answer = Next(promptId, ref errorCode);
            IPoint3d point = answer is AstUIPick ? ((AstUIPick)answer).Point : answer as IPoint3d;
            if (point == null)
                Fail(eUIErrorCodes.InputError, promptId, ref errorCode);
            return M.Point(M.Of(point));
        }

        public AstObject AcquireSingleObject(eClassType classType, int promptId, ref eUIErrorCodes errorCode)
        {
            object answer = Next(promptId, ref errorCode);
            IAstObject picked = answer is AstUIPick ? ((AstUIPick)answer).Object : answer as IAstObject;
            if (picked == null || !Accepts(picked, classType))
                Fail(eUIErrorCodes.InputError, promptId, ref errorCode);
            return (AstObject)picked;
        }

        public AstObjectsArr AcquireMultipleObjects(eClassType classType, int promptId, ref eUIErrorCodes errorCode)
        {
            object answer = Next(promptId, ref errorCode);
            IEnumerable picked = answer is IAstObject ? new object[] { answer } : answer as IEnumerable;
            if (picked == null)
                Fail(eUIErrorCodes.InputError, promptId, ref errorCode);
            AstObjectsArrClass result = new AstObjectsArrClass();
            foreach (object item in picked)
            {
                IAstObject obj = item is AstUIPick ? ((AstUIPick)item).Object : item as IAstObject;
                // The host's selection filter lets only objects of the class through.
                if (obj != null && Accepts(obj, classType))
                    result.Add(obj);
            }
            if (result.Count == 0)
                Fail(eUIErrorCodes.SelectionCancel, promptId, ref errorCode);
            return result;
        }

        /// <summary>A beam picked near one of its ends: the end nearer the picked point (the start
        /// when the answer gives no point).</summary>
        public AstObject AcquireBeamWithEnd(int promptId, ref eBeamEnd pickedEnd, ref eUIErrorCodes errorCode)
        {
            object answer = Next(promptId, ref errorCode);
            AstUIPick pick = answer as AstUIPick;
            StraightBeamClass beam = (pick != null ? pick.Object : answer) as StraightBeamClass;
            if (beam == null)
                Fail(eUIErrorCodes.InputError, promptId, ref errorCode);
            pickedEnd = eBeamEnd.kStart;
            if (pick != null && pick.Point != null)
            {
                double[] p = M.Of(pick.Point);
                if (M.Length(M.Sub(p, beam.EndArray)) < M.Length(M.Sub(p, beam.StartArray)))
                    pickedEnd = eBeamEnd.kEnd;
            }
            return beam;
        }

        static bool Accepts(IAstObject obj, eClassType classType)
        {
            return (int)classType == (int)eClassType.kNone || obj.IsKindOf(classType);
        }
    }
}
