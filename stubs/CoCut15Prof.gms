Placeholder for the CoCut Professional macro for CorelDRAW (version 15); stands in for the maker's file.
