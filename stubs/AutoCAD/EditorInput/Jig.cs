// Stand-in for AutoCAD's jigs (Jig, EntityJig, DrawJig, JigPrompts): the host has no cursor, so a jig's
// sampler reads its value from the command line once and the jig then updates its entity.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.EditorInput
{
    public enum SamplerStatus { OK = 0, NoChange = 1, Cancel = -1 }
    [Flags]
    public enum UserInputControls { NullResponseAccepted = 8, DoNotEchoCancelForCtrlC = 4, DoNotUpdateLastPoint = 2, NoDwgLimitsChecking = 1, GovernedByOrthoMode = 128, Accept3dCoordinates = 128, AcceptMouseUpAsPoint = 256, AnyBlankTerminatesInput = 512, InitialBlankTerminatesInput = 1024, AcceptOtherInputString = 2048, GovernedByUCSDetect = 4096, NoZeroResponseAccepted = 32, NoNegativeResponseAccepted = 64, UseBasePointElevation = 16, NoZDirectionOrtho = 8192 }
    public abstract partial class Jig
    {
        internal abstract void RunSampler(JigPrompts p);
        internal virtual void RunUpdate() { }
    }
    public abstract partial class EntityJig : Jig
    {
        protected EntityJig(Entity entity) { Entity = entity; }
        public Entity Entity { get; }
        protected abstract SamplerStatus Sampler(JigPrompts prompts);
        protected abstract bool Update();
        public Entity GetEntity() => Entity;
        internal override void RunSampler(JigPrompts p) => Sampler(p);
        internal override void RunUpdate() => Update();
    }
    public abstract partial class DrawJig : Jig
    {
        protected abstract SamplerStatus Sampler(JigPrompts prompts);
        protected abstract bool WorldDraw(GraphicsInterface.WorldDraw draw);
        protected virtual void ViewportDraw(GraphicsInterface.ViewportDraw draw) { }
        internal override void RunSampler(JigPrompts p) => Sampler(p);
    }
    public abstract partial class JigPromptOptions : PromptOptions
    {
        protected JigPromptOptions(string message) : base(message) { }
        public UserInputControls UserInputControls { get; set; }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
        public CursorType Cursor { get; set; }
    }
    public enum CursorType { NotSpecified = 0, Crosshair = 1, RectangularCursor = 2, RubberBand = 3, NoSpecialCursor = 4, TargetBox = 5, CrosshairNoRotate = 6, Invisible = 7, EntitySelect = 8, Parallelogram = 9, EntitySelectNoPersp = 10, PkfirstOrGrips = 11, CrosshairDashed = 12 }
    public partial class JigPromptPointOptions : JigPromptOptions
    {
        public JigPromptPointOptions() : base("") { }
        public JigPromptPointOptions(string message) : base(message) { }
        public JigPromptPointOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords) { SetMessageAndKeywords(messageAndKeywords, globalKeywords); }
    }
    public partial class JigPromptDistanceOptions : JigPromptOptions
    {
        public JigPromptDistanceOptions() : base("") { }
        public JigPromptDistanceOptions(string message) : base(message) { }
        public double DefaultValue { get; set; }
    }
    public partial class JigPromptAngleOptions : JigPromptOptions
    {
        public JigPromptAngleOptions() : base("") { }
        public JigPromptAngleOptions(string message) : base(message) { }
        public double DefaultValue { get; set; }
    }
    public partial class JigPromptStringOptions : JigPromptOptions
    {
        public JigPromptStringOptions() : base("") { }
        public JigPromptStringOptions(string message) : base(message) { }
    }
    public partial class JigPrompts
    {
        internal PromptResult Last;
        private static Editor Ed => ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
        private static bool Accepts(JigPromptOptions o, UserInputControls c) => (o.UserInputControls & c) == c;
        public PromptPointResult AcquirePoint(string message) => AcquirePoint(new JigPromptPointOptions(message));
        public PromptPointResult AcquirePoint(JigPromptPointOptions options)
        {
            // Of the input controls only NullResponseAccepted is honoured, and the cursor type is
            // ignored, where AutoCAD applies both.
            var o = new PromptPointOptions(options.Message) { AllowNone = Accepts(options, UserInputControls.NullResponseAccepted), BasePoint = options.BasePoint, UseBasePoint = options.UseBasePoint, AppendKeywordsToMessage = options.AppendKeywordsToMessage };
            foreach (Keyword k in options.Keywords) o.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName);
            var r = Ed.GetPoint(o); Last = r; return r;
        }
        public PromptDoubleResult AcquireDistance(string message) => AcquireDistance(new JigPromptDistanceOptions(message));
        public PromptDoubleResult AcquireDistance(JigPromptDistanceOptions options)
        {
            // Only the message and base point reach the prompt; the keywords and input controls
            // such as NullResponseAccepted or NoZeroResponseAccepted are ignored, though AutoCAD
            // applies them.
            var r = Ed.GetDistance(new PromptDistanceOptions(options.Message) { BasePoint = options.BasePoint, UseBasePoint = options.UseBasePoint }); Last = r; return r;
        }
        public PromptDoubleResult AcquireAngle(string message) => AcquireAngle(new JigPromptAngleOptions(message));
        public PromptDoubleResult AcquireAngle(JigPromptAngleOptions options)
        {
            // Only the message reaches the prompt; base point, keywords and input controls are
            // ignored, unlike in AutoCAD.
            var r = Ed.GetAngle(new PromptAngleOptions(options.Message)); Last = r; return r;
        }
        public PromptResult AcquireString(string message) => AcquireString(new JigPromptStringOptions(message));
        /// <summary>
        /// Keywords and input controls are ignored here.
        /// </summary>
        public PromptResult AcquireString(JigPromptStringOptions options) { var r = Ed.GetString(options.Message); Last = r; return r; }
    }
}
