/*
 * A flattened object: its reference id, runtime type and field values.
 */
using System;
using System.Collections.Generic;

namespace LoungeRepo.Contracts.Normalizer
{
    public interface INormalizedObject
    {
        String RefId { get; }
        Type ObjectType { get; }
        IEnumerable<INormalizedField> Fields { get; }
    }
}
