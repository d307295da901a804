/*
 * Identifies a stored entity by an id within a named partition.
 */
namespace LoungeRepo.Contracts.Core
{
    public interface ILoungeRepoEntityIdentity
    {
        string Id { get; }
        string Partition { get; }
    }
}
