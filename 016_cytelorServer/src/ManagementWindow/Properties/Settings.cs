/*
 * Adds a parameterless constructor to the partial class that holds the window settings.
 */
namespace cytelor.Server.ManagementWindow.Properties {
    
    
    internal sealed partial class Settings {
        
        public Settings() {
        }
    }
}
