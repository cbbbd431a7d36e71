using System.ComponentModel;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Entidades
{
    /// <summary>
    /// Azure DevOps work item type; the description is the type name that goes in the work item
    /// URL. Story is another name of UserStory.
    /// </summary>
    public enum TipoWorkItem
    {
        [Description("User Story")]
        UserStory = 1,
        [Description("Bug")]
        Bug = 2,
        [Description("Task")]
        Task = 3,
        [Description("User Story")]
        Story = UserStory
    }
}
