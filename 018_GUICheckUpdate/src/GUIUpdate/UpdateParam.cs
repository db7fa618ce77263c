/*
 * Carries the settings that the checker hands to GuiUpdate as an XML file: the texts to show, the
 * service-pack files to install and the programs to restart. Save writes the object with
 * XmlSerializer, and Get reads it back, returning null when the file does not exist. Public fields
 * and parameterless constructors keep both types serializable.
 */
using System.IO;
using System.Xml.Serialization;

namespace GUIUpdate
{
  public class AppCommand
  {
    public string Filename;
    public string Arguments;

    public AppCommand()
    {
    }

    public AppCommand(string filename, string arguments)
    {
      Filename = filename;
      Arguments = arguments;
    }

    public AppCommand (string filename)
    {
      Filename = filename;
      Arguments = null;
    }
  }

  public class UpdateParam
  {
    public string MsgUpdateFailed;
    public string MsgUpdateDone;
    public string MsgUpdating;
    public string MsgUpdateTitle;
    public string MsgClose;
    public string[] ServicePacks;
    public AppCommand[] RestartApps;

    public void Save(string filename)
    {
      XmlSerializer mySerializer = new XmlSerializer(typeof(UpdateParam));
      // FileMode.Create replaces any existing file of that name.
      FileStream myWriter = new FileStream(filename, FileMode.Create);
      mySerializer.Serialize(myWriter, this);
      myWriter.Close();
    }

    public static UpdateParam Get(string Filename)
    {
      if (!File.Exists(Filename))
        return null;

      FileStream myFileStream = new FileStream(Filename, FileMode.Open);
      XmlSerializer mySerializer = new XmlSerializer(typeof(UpdateParam));
      UpdateParam oUpdate = (UpdateParam)mySerializer.Deserialize(myFileStream);

      myFileStream.Close();

      return oUpdate;
    }
  }

}
