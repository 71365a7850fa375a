/* Stand-in for the host's Kernel32: WritePrivateProfileString, the one call the installers make,
   built as libKernel32.so for Mono. The INI work is done by GLib's key files; a NULL value
   removes the key, as the host does. */
#include <glib.h>

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    gchar *path = g_strdup(file);
    GKeyFile *ini = g_key_file_new();
    gboolean ok;

    /* The callers join paths with backslashes. A missing file starts empty. */
    g_strdelimit(path, "\\", '/');
    g_key_file_load_from_file(ini, path, G_KEY_FILE_KEEP_COMMENTS, NULL);
    if (value)
        g_key_file_set_value(ini, section, key, value);
    else
        g_key_file_remove_key(ini, section, key, NULL);
    ok = g_key_file_save_to_file(ini, path, NULL);
    g_key_file_free(ini);
    g_free(path);
    return ok ? 1 : 0;
}
