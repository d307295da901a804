using LoungeRepo.Contracts.Core;

namespace LoungeRepo.Contracts.Normalizer
{
    /// <summary>
    /// A normalized object that is stored on its own, under its identity.
    /// </summary>
    public interface INormalizedEntity : INormalizedObject, ILoungeRepoEntityIdentity
    {
    }
}
