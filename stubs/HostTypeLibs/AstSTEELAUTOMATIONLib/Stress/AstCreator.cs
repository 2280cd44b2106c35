// Stand-in for the host's creator object (AstSTEELAUTOMATIONLib.IAstCreator) that a stress-module
// joint hands out: it answers the model id (handle) the user sees for an object id of the joint.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstCreator
    {
        int GetAstID(int objectId);
    }

    /// <summary>The stand-in's model shows its objects under their own ids.</summary>
    public partial class AstCreatorClass : IAstCreator
    {
        public int GetAstID(int objectId)
        {
            return objectId;
        }
    }
}
