/*
 * Extends the generated Settings class: its constructor registers one SettingsSaving handler that
 * runs before every save of the settings.
 */
namespace Tits.Properties
{
	internal sealed partial class Settings
	{
		public Settings()
		{
			// Mono の設定プロバイダは、一度も代入していない設定（DBFile など）を空欄で保存してしまう。
			// 保存の前に全ての値を代入し直して、既定値もそのまま保存させる。
			SettingsSaving += (sender, e) =>
			{
				foreach (System.Configuration.SettingsProperty property in Properties)
				{
					this[property.Name] = this[property.Name];
				}
			};
		}
	}
}
