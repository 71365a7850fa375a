Placeholder for the CoCut Professional macro for CorelDRAW (version 13); stands in for the maker's file.
