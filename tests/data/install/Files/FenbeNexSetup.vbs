WScript.Echo "FenbeNex setup"
