/// <summary>
/// Pairs a string id with an optional numeric variation_id, which stays null when no value is
/// given.
/// </summary>
class ItemRelation
{
    public string id { get; set; }
    public long? variation_id { get; set; }
}
