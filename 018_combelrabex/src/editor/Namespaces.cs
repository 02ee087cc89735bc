// Namespaces that some files import (using) although they hold no type the files call.
namespace com.belrabex.editor.i18n { }
namespace com.belrabex.editor.model { }
namespace com.belrabex.util.type { }
